namespace Evmenex.DMCMotion.RTEX
{
    partial class RTEXLogReaderForm
    {
        /// <summary>
        /// 必需的设计器变量。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 清理所有正在使用的资源。
        /// </summary>
        /// <param name="disposing">如果应释放托管资源，为 true；否则为 false。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows 窗体设计器生成的代码

        /// <summary>
        /// 设计器支持所需的方法 - 不要修改
        /// 使用代码编辑器修改此方法的内容。
        /// </summary>
        private void InitializeComponent()
        {
            this.button_start = new System.Windows.Forms.Button();
            this.button_savelog = new System.Windows.Forms.Button();
            this.button_check = new System.Windows.Forms.Button();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.comboBox_byte = new System.Windows.Forms.ComboBox();
            this.radioButton_send = new System.Windows.Forms.RadioButton();
            this.radioButton_recv = new System.Windows.Forms.RadioButton();
            this.textBox_stopcount = new System.Windows.Forms.TextBox();
            this.textBox_conditiondata = new System.Windows.Forms.TextBox();
            this.label7 = new System.Windows.Forms.Label();
            this.textBox_maskdata = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.checkBox_stopcondition = new System.Windows.Forms.CheckBox();
            this.label5 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.label75 = new System.Windows.Forms.Label();
            this.label42 = new System.Windows.Forms.Label();
            this.label74 = new System.Windows.Forms.Label();
            this.label26 = new System.Windows.Forms.Label();
            this.label73 = new System.Windows.Forms.Label();
            this.label41 = new System.Windows.Forms.Label();
            this.label72 = new System.Windows.Forms.Label();
            this.label22 = new System.Windows.Forms.Label();
            this.label71 = new System.Windows.Forms.Label();
            this.label40 = new System.Windows.Forms.Label();
            this.label70 = new System.Windows.Forms.Label();
            this.label18 = new System.Windows.Forms.Label();
            this.label69 = new System.Windows.Forms.Label();
            this.label39 = new System.Windows.Forms.Label();
            this.label68 = new System.Windows.Forms.Label();
            this.label14 = new System.Windows.Forms.Label();
            this.label67 = new System.Windows.Forms.Label();
            this.label38 = new System.Windows.Forms.Label();
            this.label66 = new System.Windows.Forms.Label();
            this.label25 = new System.Windows.Forms.Label();
            this.label65 = new System.Windows.Forms.Label();
            this.label37 = new System.Windows.Forms.Label();
            this.label64 = new System.Windows.Forms.Label();
            this.label21 = new System.Windows.Forms.Label();
            this.label63 = new System.Windows.Forms.Label();
            this.label36 = new System.Windows.Forms.Label();
            this.label62 = new System.Windows.Forms.Label();
            this.label17 = new System.Windows.Forms.Label();
            this.label61 = new System.Windows.Forms.Label();
            this.label35 = new System.Windows.Forms.Label();
            this.label60 = new System.Windows.Forms.Label();
            this.label13 = new System.Windows.Forms.Label();
            this.label59 = new System.Windows.Forms.Label();
            this.label34 = new System.Windows.Forms.Label();
            this.label58 = new System.Windows.Forms.Label();
            this.label24 = new System.Windows.Forms.Label();
            this.label57 = new System.Windows.Forms.Label();
            this.label33 = new System.Windows.Forms.Label();
            this.label56 = new System.Windows.Forms.Label();
            this.label20 = new System.Windows.Forms.Label();
            this.label55 = new System.Windows.Forms.Label();
            this.label32 = new System.Windows.Forms.Label();
            this.label54 = new System.Windows.Forms.Label();
            this.label16 = new System.Windows.Forms.Label();
            this.label53 = new System.Windows.Forms.Label();
            this.label31 = new System.Windows.Forms.Label();
            this.label52 = new System.Windows.Forms.Label();
            this.label12 = new System.Windows.Forms.Label();
            this.label51 = new System.Windows.Forms.Label();
            this.label30 = new System.Windows.Forms.Label();
            this.label50 = new System.Windows.Forms.Label();
            this.label23 = new System.Windows.Forms.Label();
            this.label49 = new System.Windows.Forms.Label();
            this.label29 = new System.Windows.Forms.Label();
            this.label48 = new System.Windows.Forms.Label();
            this.label19 = new System.Windows.Forms.Label();
            this.label47 = new System.Windows.Forms.Label();
            this.label28 = new System.Windows.Forms.Label();
            this.label46 = new System.Windows.Forms.Label();
            this.label15 = new System.Windows.Forms.Label();
            this.label45 = new System.Windows.Forms.Label();
            this.label27 = new System.Windows.Forms.Label();
            this.label44 = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.label43 = new System.Windows.Forms.Label();
            this.textBox_TX_31 = new System.Windows.Forms.TextBox();
            this.label10 = new System.Windows.Forms.Label();
            this.textBox_TX_15 = new System.Windows.Forms.TextBox();
            this.textBox_RX_31 = new System.Windows.Forms.TextBox();
            this.textBox_TX_27 = new System.Windows.Forms.TextBox();
            this.textBox_RX_15 = new System.Windows.Forms.TextBox();
            this.textBox_TX_11 = new System.Windows.Forms.TextBox();
            this.textBox_RX_27 = new System.Windows.Forms.TextBox();
            this.textBox_TX_23 = new System.Windows.Forms.TextBox();
            this.textBox_RX_11 = new System.Windows.Forms.TextBox();
            this.textBox_TX_7 = new System.Windows.Forms.TextBox();
            this.textBox_RX_23 = new System.Windows.Forms.TextBox();
            this.textBox_TX_19 = new System.Windows.Forms.TextBox();
            this.textBox_RX_7 = new System.Windows.Forms.TextBox();
            this.textBox_TX_3 = new System.Windows.Forms.TextBox();
            this.textBox_RX_19 = new System.Windows.Forms.TextBox();
            this.textBox_TX_30 = new System.Windows.Forms.TextBox();
            this.textBox_RX_3 = new System.Windows.Forms.TextBox();
            this.textBox_TX_14 = new System.Windows.Forms.TextBox();
            this.textBox_RX_30 = new System.Windows.Forms.TextBox();
            this.textBox_TX_26 = new System.Windows.Forms.TextBox();
            this.textBox_RX_14 = new System.Windows.Forms.TextBox();
            this.textBox_TX_10 = new System.Windows.Forms.TextBox();
            this.textBox_RX_26 = new System.Windows.Forms.TextBox();
            this.textBox_TX_22 = new System.Windows.Forms.TextBox();
            this.textBox_RX_10 = new System.Windows.Forms.TextBox();
            this.textBox_TX_6 = new System.Windows.Forms.TextBox();
            this.textBox_RX_22 = new System.Windows.Forms.TextBox();
            this.textBox_TX_18 = new System.Windows.Forms.TextBox();
            this.textBox_RX_6 = new System.Windows.Forms.TextBox();
            this.textBox_TX_2 = new System.Windows.Forms.TextBox();
            this.textBox_RX_18 = new System.Windows.Forms.TextBox();
            this.textBox_TX_29 = new System.Windows.Forms.TextBox();
            this.textBox_RX_2 = new System.Windows.Forms.TextBox();
            this.textBox_TX_13 = new System.Windows.Forms.TextBox();
            this.textBox_RX_29 = new System.Windows.Forms.TextBox();
            this.textBox_TX_25 = new System.Windows.Forms.TextBox();
            this.textBox_RX_13 = new System.Windows.Forms.TextBox();
            this.textBox_TX_9 = new System.Windows.Forms.TextBox();
            this.textBox_RX_25 = new System.Windows.Forms.TextBox();
            this.textBox_TX_28 = new System.Windows.Forms.TextBox();
            this.textBox_RX_9 = new System.Windows.Forms.TextBox();
            this.textBox_TX_12 = new System.Windows.Forms.TextBox();
            this.textBox_RX_28 = new System.Windows.Forms.TextBox();
            this.textBox_TX_24 = new System.Windows.Forms.TextBox();
            this.textBox_RX_12 = new System.Windows.Forms.TextBox();
            this.textBox_TX_8 = new System.Windows.Forms.TextBox();
            this.textBox_RX_24 = new System.Windows.Forms.TextBox();
            this.textBox_TX_21 = new System.Windows.Forms.TextBox();
            this.textBox_RX_8 = new System.Windows.Forms.TextBox();
            this.textBox_TX_5 = new System.Windows.Forms.TextBox();
            this.textBox_RX_21 = new System.Windows.Forms.TextBox();
            this.textBox_TX_20 = new System.Windows.Forms.TextBox();
            this.textBox_RX_5 = new System.Windows.Forms.TextBox();
            this.textBox_TX_4 = new System.Windows.Forms.TextBox();
            this.textBox_RX_20 = new System.Windows.Forms.TextBox();
            this.textBox_TX_17 = new System.Windows.Forms.TextBox();
            this.textBox_RX_4 = new System.Windows.Forms.TextBox();
            this.textBox_TX_1 = new System.Windows.Forms.TextBox();
            this.textBox_RX_17 = new System.Windows.Forms.TextBox();
            this.textBox_TX_16 = new System.Windows.Forms.TextBox();
            this.textBox_RX_1 = new System.Windows.Forms.TextBox();
            this.textBox_TX_0 = new System.Windows.Forms.TextBox();
            this.textBox_RX_16 = new System.Windows.Forms.TextBox();
            this.textBox_RX_0 = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.textBox_Status = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.textBox_Phase = new System.Windows.Forms.TextBox();
            this.radioButton_16byte = new System.Windows.Forms.RadioButton();
            this.radioButton_32byte = new System.Windows.Forms.RadioButton();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.comboBox_nodeid = new System.Windows.Forms.ComboBox();
            this.label76 = new System.Windows.Forms.Label();
            this.groupBox2.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // button_start
            // 
            this.button_start.Location = new System.Drawing.Point(33, 92);
            this.button_start.Name = "button_start";
            this.button_start.Size = new System.Drawing.Size(137, 34);
            this.button_start.TabIndex = 1;
            this.button_start.Text = "START";
            this.button_start.UseVisualStyleBackColor = true;
            this.button_start.Click += new System.EventHandler(this.button_start_Click);
            // 
            // button_savelog
            // 
            this.button_savelog.Location = new System.Drawing.Point(33, 132);
            this.button_savelog.Name = "button_savelog";
            this.button_savelog.Size = new System.Drawing.Size(137, 34);
            this.button_savelog.TabIndex = 1;
            this.button_savelog.Text = "SAVE LOG";
            this.button_savelog.UseVisualStyleBackColor = true;
            this.button_savelog.Click += new System.EventHandler(this.button_savelog_Click);
            // 
            // button_check
            // 
            this.button_check.Location = new System.Drawing.Point(33, 172);
            this.button_check.Name = "button_check";
            this.button_check.Size = new System.Drawing.Size(137, 34);
            this.button_check.TabIndex = 1;
            this.button_check.Text = "Check!";
            this.button_check.UseVisualStyleBackColor = true;
            this.button_check.Click += new System.EventHandler(this.button_check_Click);
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.comboBox_byte);
            this.groupBox2.Controls.Add(this.radioButton_send);
            this.groupBox2.Controls.Add(this.radioButton_recv);
            this.groupBox2.Controls.Add(this.textBox_stopcount);
            this.groupBox2.Controls.Add(this.textBox_conditiondata);
            this.groupBox2.Controls.Add(this.label7);
            this.groupBox2.Controls.Add(this.textBox_maskdata);
            this.groupBox2.Controls.Add(this.label6);
            this.groupBox2.Controls.Add(this.checkBox_stopcondition);
            this.groupBox2.Controls.Add(this.label5);
            this.groupBox2.Controls.Add(this.label9);
            this.groupBox2.Controls.Add(this.label8);
            this.groupBox2.Controls.Add(this.label4);
            this.groupBox2.Controls.Add(this.label3);
            this.groupBox2.Location = new System.Drawing.Point(218, 44);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(463, 222);
            this.groupBox2.TabIndex = 4;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Stop Condition";
            // 
            // comboBox_byte
            // 
            this.comboBox_byte.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox_byte.FormattingEnabled = true;
            this.comboBox_byte.Location = new System.Drawing.Point(145, 44);
            this.comboBox_byte.Name = "comboBox_byte";
            this.comboBox_byte.Size = new System.Drawing.Size(84, 20);
            this.comboBox_byte.TabIndex = 2;
            // 
            // radioButton_send
            // 
            this.radioButton_send.AutoSize = true;
            this.radioButton_send.Location = new System.Drawing.Point(82, 44);
            this.radioButton_send.Name = "radioButton_send";
            this.radioButton_send.Size = new System.Drawing.Size(47, 16);
            this.radioButton_send.TabIndex = 1;
            this.radioButton_send.TabStop = true;
            this.radioButton_send.Text = "Send";
            this.radioButton_send.UseVisualStyleBackColor = true;
            // 
            // radioButton_recv
            // 
            this.radioButton_recv.AutoSize = true;
            this.radioButton_recv.Location = new System.Drawing.Point(18, 44);
            this.radioButton_recv.Name = "radioButton_recv";
            this.radioButton_recv.Size = new System.Drawing.Size(47, 16);
            this.radioButton_recv.TabIndex = 1;
            this.radioButton_recv.TabStop = true;
            this.radioButton_recv.Text = "Recv";
            this.radioButton_recv.UseVisualStyleBackColor = true;
            // 
            // textBox_stopcount
            // 
            this.textBox_stopcount.Location = new System.Drawing.Point(175, 168);
            this.textBox_stopcount.Name = "textBox_stopcount";
            this.textBox_stopcount.Size = new System.Drawing.Size(89, 21);
            this.textBox_stopcount.TabIndex = 3;
            this.textBox_stopcount.Text = "0";
            // 
            // textBox_conditiondata
            // 
            this.textBox_conditiondata.Location = new System.Drawing.Point(175, 133);
            this.textBox_conditiondata.Name = "textBox_conditiondata";
            this.textBox_conditiondata.Size = new System.Drawing.Size(89, 21);
            this.textBox_conditiondata.TabIndex = 3;
            this.textBox_conditiondata.Text = "0x00";
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(19, 171);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(149, 12);
            this.label7.TabIndex = 2;
            this.label7.Text = "Stop Logging after count";
            this.label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // textBox_maskdata
            // 
            this.textBox_maskdata.Location = new System.Drawing.Point(175, 105);
            this.textBox_maskdata.Name = "textBox_maskdata";
            this.textBox_maskdata.Size = new System.Drawing.Size(89, 21);
            this.textBox_maskdata.TabIndex = 3;
            this.textBox_maskdata.Text = "0x00";
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(66, 130);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(89, 24);
            this.label6.TabIndex = 2;
            this.label6.Text = "Condition Data\r\nthen";
            this.label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // checkBox_stopcondition
            // 
            this.checkBox_stopcondition.AutoSize = true;
            this.checkBox_stopcondition.Location = new System.Drawing.Point(18, 21);
            this.checkBox_stopcondition.Name = "checkBox_stopcondition";
            this.checkBox_stopcondition.Size = new System.Drawing.Size(150, 16);
            this.checkBox_stopcondition.TabIndex = 0;
            this.checkBox_stopcondition.Text = "Enable Stop Condition";
            this.checkBox_stopcondition.UseVisualStyleBackColor = true;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(81, 102);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(59, 24);
            this.label5.TabIndex = 2;
            this.label5.Text = "Mask Data\r\n=";
            this.label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new System.Drawing.Point(270, 136);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(65, 12);
            this.label9.TabIndex = 2;
            this.label9.Text = "(HEX=0x**)";
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Location = new System.Drawing.Point(270, 108);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(65, 12);
            this.label8.TabIndex = 2;
            this.label8.Text = "(HEX=0x**)";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(105, 80);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(11, 12);
            this.label4.TabIndex = 2;
            this.label4.Text = "&&";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(235, 47);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(29, 12);
            this.label3.TabIndex = 2;
            this.label3.Text = "Byte";
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.label75);
            this.groupBox3.Controls.Add(this.label42);
            this.groupBox3.Controls.Add(this.label74);
            this.groupBox3.Controls.Add(this.label26);
            this.groupBox3.Controls.Add(this.label73);
            this.groupBox3.Controls.Add(this.label41);
            this.groupBox3.Controls.Add(this.label72);
            this.groupBox3.Controls.Add(this.label22);
            this.groupBox3.Controls.Add(this.label71);
            this.groupBox3.Controls.Add(this.label40);
            this.groupBox3.Controls.Add(this.label70);
            this.groupBox3.Controls.Add(this.label18);
            this.groupBox3.Controls.Add(this.label69);
            this.groupBox3.Controls.Add(this.label39);
            this.groupBox3.Controls.Add(this.label68);
            this.groupBox3.Controls.Add(this.label14);
            this.groupBox3.Controls.Add(this.label67);
            this.groupBox3.Controls.Add(this.label38);
            this.groupBox3.Controls.Add(this.label66);
            this.groupBox3.Controls.Add(this.label25);
            this.groupBox3.Controls.Add(this.label65);
            this.groupBox3.Controls.Add(this.label37);
            this.groupBox3.Controls.Add(this.label64);
            this.groupBox3.Controls.Add(this.label21);
            this.groupBox3.Controls.Add(this.label63);
            this.groupBox3.Controls.Add(this.label36);
            this.groupBox3.Controls.Add(this.label62);
            this.groupBox3.Controls.Add(this.label17);
            this.groupBox3.Controls.Add(this.label61);
            this.groupBox3.Controls.Add(this.label35);
            this.groupBox3.Controls.Add(this.label60);
            this.groupBox3.Controls.Add(this.label13);
            this.groupBox3.Controls.Add(this.label59);
            this.groupBox3.Controls.Add(this.label34);
            this.groupBox3.Controls.Add(this.label58);
            this.groupBox3.Controls.Add(this.label24);
            this.groupBox3.Controls.Add(this.label57);
            this.groupBox3.Controls.Add(this.label33);
            this.groupBox3.Controls.Add(this.label56);
            this.groupBox3.Controls.Add(this.label20);
            this.groupBox3.Controls.Add(this.label55);
            this.groupBox3.Controls.Add(this.label32);
            this.groupBox3.Controls.Add(this.label54);
            this.groupBox3.Controls.Add(this.label16);
            this.groupBox3.Controls.Add(this.label53);
            this.groupBox3.Controls.Add(this.label31);
            this.groupBox3.Controls.Add(this.label52);
            this.groupBox3.Controls.Add(this.label12);
            this.groupBox3.Controls.Add(this.label51);
            this.groupBox3.Controls.Add(this.label30);
            this.groupBox3.Controls.Add(this.label50);
            this.groupBox3.Controls.Add(this.label23);
            this.groupBox3.Controls.Add(this.label49);
            this.groupBox3.Controls.Add(this.label29);
            this.groupBox3.Controls.Add(this.label48);
            this.groupBox3.Controls.Add(this.label19);
            this.groupBox3.Controls.Add(this.label47);
            this.groupBox3.Controls.Add(this.label28);
            this.groupBox3.Controls.Add(this.label46);
            this.groupBox3.Controls.Add(this.label15);
            this.groupBox3.Controls.Add(this.label45);
            this.groupBox3.Controls.Add(this.label27);
            this.groupBox3.Controls.Add(this.label44);
            this.groupBox3.Controls.Add(this.label11);
            this.groupBox3.Controls.Add(this.label43);
            this.groupBox3.Controls.Add(this.textBox_TX_31);
            this.groupBox3.Controls.Add(this.label10);
            this.groupBox3.Controls.Add(this.textBox_TX_15);
            this.groupBox3.Controls.Add(this.textBox_RX_31);
            this.groupBox3.Controls.Add(this.textBox_TX_27);
            this.groupBox3.Controls.Add(this.textBox_RX_15);
            this.groupBox3.Controls.Add(this.textBox_TX_11);
            this.groupBox3.Controls.Add(this.textBox_RX_27);
            this.groupBox3.Controls.Add(this.textBox_TX_23);
            this.groupBox3.Controls.Add(this.textBox_RX_11);
            this.groupBox3.Controls.Add(this.textBox_TX_7);
            this.groupBox3.Controls.Add(this.textBox_RX_23);
            this.groupBox3.Controls.Add(this.textBox_TX_19);
            this.groupBox3.Controls.Add(this.textBox_RX_7);
            this.groupBox3.Controls.Add(this.textBox_TX_3);
            this.groupBox3.Controls.Add(this.textBox_RX_19);
            this.groupBox3.Controls.Add(this.textBox_TX_30);
            this.groupBox3.Controls.Add(this.textBox_RX_3);
            this.groupBox3.Controls.Add(this.textBox_TX_14);
            this.groupBox3.Controls.Add(this.textBox_RX_30);
            this.groupBox3.Controls.Add(this.textBox_TX_26);
            this.groupBox3.Controls.Add(this.textBox_RX_14);
            this.groupBox3.Controls.Add(this.textBox_TX_10);
            this.groupBox3.Controls.Add(this.textBox_RX_26);
            this.groupBox3.Controls.Add(this.textBox_TX_22);
            this.groupBox3.Controls.Add(this.textBox_RX_10);
            this.groupBox3.Controls.Add(this.textBox_TX_6);
            this.groupBox3.Controls.Add(this.textBox_RX_22);
            this.groupBox3.Controls.Add(this.textBox_TX_18);
            this.groupBox3.Controls.Add(this.textBox_RX_6);
            this.groupBox3.Controls.Add(this.textBox_TX_2);
            this.groupBox3.Controls.Add(this.textBox_RX_18);
            this.groupBox3.Controls.Add(this.textBox_TX_29);
            this.groupBox3.Controls.Add(this.textBox_RX_2);
            this.groupBox3.Controls.Add(this.textBox_TX_13);
            this.groupBox3.Controls.Add(this.textBox_RX_29);
            this.groupBox3.Controls.Add(this.textBox_TX_25);
            this.groupBox3.Controls.Add(this.textBox_RX_13);
            this.groupBox3.Controls.Add(this.textBox_TX_9);
            this.groupBox3.Controls.Add(this.textBox_RX_25);
            this.groupBox3.Controls.Add(this.textBox_TX_28);
            this.groupBox3.Controls.Add(this.textBox_RX_9);
            this.groupBox3.Controls.Add(this.textBox_TX_12);
            this.groupBox3.Controls.Add(this.textBox_RX_28);
            this.groupBox3.Controls.Add(this.textBox_TX_24);
            this.groupBox3.Controls.Add(this.textBox_RX_12);
            this.groupBox3.Controls.Add(this.textBox_TX_8);
            this.groupBox3.Controls.Add(this.textBox_RX_24);
            this.groupBox3.Controls.Add(this.textBox_TX_21);
            this.groupBox3.Controls.Add(this.textBox_RX_8);
            this.groupBox3.Controls.Add(this.textBox_TX_5);
            this.groupBox3.Controls.Add(this.textBox_RX_21);
            this.groupBox3.Controls.Add(this.textBox_TX_20);
            this.groupBox3.Controls.Add(this.textBox_RX_5);
            this.groupBox3.Controls.Add(this.textBox_TX_4);
            this.groupBox3.Controls.Add(this.textBox_RX_20);
            this.groupBox3.Controls.Add(this.textBox_TX_17);
            this.groupBox3.Controls.Add(this.textBox_RX_4);
            this.groupBox3.Controls.Add(this.textBox_TX_1);
            this.groupBox3.Controls.Add(this.textBox_RX_17);
            this.groupBox3.Controls.Add(this.textBox_TX_16);
            this.groupBox3.Controls.Add(this.textBox_RX_1);
            this.groupBox3.Controls.Add(this.textBox_TX_0);
            this.groupBox3.Controls.Add(this.textBox_RX_16);
            this.groupBox3.Controls.Add(this.textBox_RX_0);
            this.groupBox3.Location = new System.Drawing.Point(12, 282);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(669, 236);
            this.groupBox3.TabIndex = 5;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = "Communication Data";
            // 
            // label75
            // 
            this.label75.AutoSize = true;
            this.label75.Location = new System.Drawing.Point(625, 180);
            this.label75.Name = "label75";
            this.label75.Size = new System.Drawing.Size(17, 12);
            this.label75.TabIndex = 0;
            this.label75.Text = "31";
            // 
            // label42
            // 
            this.label42.AutoSize = true;
            this.label42.Location = new System.Drawing.Point(627, 81);
            this.label42.Name = "label42";
            this.label42.Size = new System.Drawing.Size(17, 12);
            this.label42.TabIndex = 0;
            this.label42.Text = "31";
            // 
            // label74
            // 
            this.label74.AutoSize = true;
            this.label74.Location = new System.Drawing.Point(625, 138);
            this.label74.Name = "label74";
            this.label74.Size = new System.Drawing.Size(17, 12);
            this.label74.TabIndex = 0;
            this.label74.Text = "15";
            // 
            // label26
            // 
            this.label26.AutoSize = true;
            this.label26.Location = new System.Drawing.Point(627, 39);
            this.label26.Name = "label26";
            this.label26.Size = new System.Drawing.Size(17, 12);
            this.label26.TabIndex = 0;
            this.label26.Text = "15";
            // 
            // label73
            // 
            this.label73.AutoSize = true;
            this.label73.Location = new System.Drawing.Point(465, 180);
            this.label73.Name = "label73";
            this.label73.Size = new System.Drawing.Size(17, 12);
            this.label73.TabIndex = 0;
            this.label73.Text = "27";
            // 
            // label41
            // 
            this.label41.AutoSize = true;
            this.label41.Location = new System.Drawing.Point(467, 81);
            this.label41.Name = "label41";
            this.label41.Size = new System.Drawing.Size(17, 12);
            this.label41.TabIndex = 0;
            this.label41.Text = "27";
            // 
            // label72
            // 
            this.label72.AutoSize = true;
            this.label72.Location = new System.Drawing.Point(465, 138);
            this.label72.Name = "label72";
            this.label72.Size = new System.Drawing.Size(17, 12);
            this.label72.TabIndex = 0;
            this.label72.Text = "11";
            // 
            // label22
            // 
            this.label22.AutoSize = true;
            this.label22.Location = new System.Drawing.Point(467, 39);
            this.label22.Name = "label22";
            this.label22.Size = new System.Drawing.Size(17, 12);
            this.label22.TabIndex = 0;
            this.label22.Text = "11";
            // 
            // label71
            // 
            this.label71.AutoSize = true;
            this.label71.Location = new System.Drawing.Point(311, 180);
            this.label71.Name = "label71";
            this.label71.Size = new System.Drawing.Size(17, 12);
            this.label71.TabIndex = 0;
            this.label71.Text = "23";
            // 
            // label40
            // 
            this.label40.AutoSize = true;
            this.label40.Location = new System.Drawing.Point(313, 81);
            this.label40.Name = "label40";
            this.label40.Size = new System.Drawing.Size(17, 12);
            this.label40.TabIndex = 0;
            this.label40.Text = "23";
            // 
            // label70
            // 
            this.label70.AutoSize = true;
            this.label70.Location = new System.Drawing.Point(311, 138);
            this.label70.Name = "label70";
            this.label70.Size = new System.Drawing.Size(11, 12);
            this.label70.TabIndex = 0;
            this.label70.Text = "7";
            // 
            // label18
            // 
            this.label18.AutoSize = true;
            this.label18.Location = new System.Drawing.Point(313, 39);
            this.label18.Name = "label18";
            this.label18.Size = new System.Drawing.Size(11, 12);
            this.label18.TabIndex = 0;
            this.label18.Text = "7";
            // 
            // label69
            // 
            this.label69.AutoSize = true;
            this.label69.Location = new System.Drawing.Point(154, 180);
            this.label69.Name = "label69";
            this.label69.Size = new System.Drawing.Size(17, 12);
            this.label69.TabIndex = 0;
            this.label69.Text = "19";
            // 
            // label39
            // 
            this.label39.AutoSize = true;
            this.label39.Location = new System.Drawing.Point(156, 81);
            this.label39.Name = "label39";
            this.label39.Size = new System.Drawing.Size(17, 12);
            this.label39.TabIndex = 0;
            this.label39.Text = "19";
            // 
            // label68
            // 
            this.label68.AutoSize = true;
            this.label68.Location = new System.Drawing.Point(154, 138);
            this.label68.Name = "label68";
            this.label68.Size = new System.Drawing.Size(11, 12);
            this.label68.TabIndex = 0;
            this.label68.Text = "3";
            // 
            // label14
            // 
            this.label14.AutoSize = true;
            this.label14.Location = new System.Drawing.Point(156, 39);
            this.label14.Name = "label14";
            this.label14.Size = new System.Drawing.Size(11, 12);
            this.label14.TabIndex = 0;
            this.label14.Text = "3";
            // 
            // label67
            // 
            this.label67.AutoSize = true;
            this.label67.Location = new System.Drawing.Point(590, 180);
            this.label67.Name = "label67";
            this.label67.Size = new System.Drawing.Size(17, 12);
            this.label67.TabIndex = 0;
            this.label67.Text = "30";
            // 
            // label38
            // 
            this.label38.AutoSize = true;
            this.label38.Location = new System.Drawing.Point(592, 81);
            this.label38.Name = "label38";
            this.label38.Size = new System.Drawing.Size(17, 12);
            this.label38.TabIndex = 0;
            this.label38.Text = "30";
            // 
            // label66
            // 
            this.label66.AutoSize = true;
            this.label66.Location = new System.Drawing.Point(590, 138);
            this.label66.Name = "label66";
            this.label66.Size = new System.Drawing.Size(17, 12);
            this.label66.TabIndex = 0;
            this.label66.Text = "14";
            // 
            // label25
            // 
            this.label25.AutoSize = true;
            this.label25.Location = new System.Drawing.Point(592, 39);
            this.label25.Name = "label25";
            this.label25.Size = new System.Drawing.Size(17, 12);
            this.label25.TabIndex = 0;
            this.label25.Text = "14";
            // 
            // label65
            // 
            this.label65.AutoSize = true;
            this.label65.Location = new System.Drawing.Point(430, 180);
            this.label65.Name = "label65";
            this.label65.Size = new System.Drawing.Size(17, 12);
            this.label65.TabIndex = 0;
            this.label65.Text = "26";
            // 
            // label37
            // 
            this.label37.AutoSize = true;
            this.label37.Location = new System.Drawing.Point(432, 81);
            this.label37.Name = "label37";
            this.label37.Size = new System.Drawing.Size(17, 12);
            this.label37.TabIndex = 0;
            this.label37.Text = "26";
            // 
            // label64
            // 
            this.label64.AutoSize = true;
            this.label64.Location = new System.Drawing.Point(430, 138);
            this.label64.Name = "label64";
            this.label64.Size = new System.Drawing.Size(17, 12);
            this.label64.TabIndex = 0;
            this.label64.Text = "10";
            // 
            // label21
            // 
            this.label21.AutoSize = true;
            this.label21.Location = new System.Drawing.Point(432, 39);
            this.label21.Name = "label21";
            this.label21.Size = new System.Drawing.Size(17, 12);
            this.label21.TabIndex = 0;
            this.label21.Text = "10";
            // 
            // label63
            // 
            this.label63.AutoSize = true;
            this.label63.Location = new System.Drawing.Point(276, 180);
            this.label63.Name = "label63";
            this.label63.Size = new System.Drawing.Size(17, 12);
            this.label63.TabIndex = 0;
            this.label63.Text = "22";
            // 
            // label36
            // 
            this.label36.AutoSize = true;
            this.label36.Location = new System.Drawing.Point(278, 81);
            this.label36.Name = "label36";
            this.label36.Size = new System.Drawing.Size(17, 12);
            this.label36.TabIndex = 0;
            this.label36.Text = "22";
            // 
            // label62
            // 
            this.label62.AutoSize = true;
            this.label62.Location = new System.Drawing.Point(276, 138);
            this.label62.Name = "label62";
            this.label62.Size = new System.Drawing.Size(11, 12);
            this.label62.TabIndex = 0;
            this.label62.Text = "6";
            // 
            // label17
            // 
            this.label17.AutoSize = true;
            this.label17.Location = new System.Drawing.Point(278, 39);
            this.label17.Name = "label17";
            this.label17.Size = new System.Drawing.Size(11, 12);
            this.label17.TabIndex = 0;
            this.label17.Text = "6";
            // 
            // label61
            // 
            this.label61.AutoSize = true;
            this.label61.Location = new System.Drawing.Point(119, 180);
            this.label61.Name = "label61";
            this.label61.Size = new System.Drawing.Size(17, 12);
            this.label61.TabIndex = 0;
            this.label61.Text = "18";
            // 
            // label35
            // 
            this.label35.AutoSize = true;
            this.label35.Location = new System.Drawing.Point(121, 81);
            this.label35.Name = "label35";
            this.label35.Size = new System.Drawing.Size(17, 12);
            this.label35.TabIndex = 0;
            this.label35.Text = "18";
            // 
            // label60
            // 
            this.label60.AutoSize = true;
            this.label60.Location = new System.Drawing.Point(119, 138);
            this.label60.Name = "label60";
            this.label60.Size = new System.Drawing.Size(11, 12);
            this.label60.TabIndex = 0;
            this.label60.Text = "2";
            // 
            // label13
            // 
            this.label13.AutoSize = true;
            this.label13.Location = new System.Drawing.Point(121, 39);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(11, 12);
            this.label13.TabIndex = 0;
            this.label13.Text = "2";
            // 
            // label59
            // 
            this.label59.AutoSize = true;
            this.label59.Location = new System.Drawing.Point(555, 180);
            this.label59.Name = "label59";
            this.label59.Size = new System.Drawing.Size(17, 12);
            this.label59.TabIndex = 0;
            this.label59.Text = "29";
            // 
            // label34
            // 
            this.label34.AutoSize = true;
            this.label34.Location = new System.Drawing.Point(557, 81);
            this.label34.Name = "label34";
            this.label34.Size = new System.Drawing.Size(17, 12);
            this.label34.TabIndex = 0;
            this.label34.Text = "29";
            // 
            // label58
            // 
            this.label58.AutoSize = true;
            this.label58.Location = new System.Drawing.Point(555, 138);
            this.label58.Name = "label58";
            this.label58.Size = new System.Drawing.Size(17, 12);
            this.label58.TabIndex = 0;
            this.label58.Text = "13";
            // 
            // label24
            // 
            this.label24.AutoSize = true;
            this.label24.Location = new System.Drawing.Point(557, 39);
            this.label24.Name = "label24";
            this.label24.Size = new System.Drawing.Size(17, 12);
            this.label24.TabIndex = 0;
            this.label24.Text = "13";
            // 
            // label57
            // 
            this.label57.AutoSize = true;
            this.label57.Location = new System.Drawing.Point(395, 180);
            this.label57.Name = "label57";
            this.label57.Size = new System.Drawing.Size(17, 12);
            this.label57.TabIndex = 0;
            this.label57.Text = "25";
            // 
            // label33
            // 
            this.label33.AutoSize = true;
            this.label33.Location = new System.Drawing.Point(397, 81);
            this.label33.Name = "label33";
            this.label33.Size = new System.Drawing.Size(17, 12);
            this.label33.TabIndex = 0;
            this.label33.Text = "25";
            // 
            // label56
            // 
            this.label56.AutoSize = true;
            this.label56.Location = new System.Drawing.Point(395, 138);
            this.label56.Name = "label56";
            this.label56.Size = new System.Drawing.Size(11, 12);
            this.label56.TabIndex = 0;
            this.label56.Text = "9";
            // 
            // label20
            // 
            this.label20.AutoSize = true;
            this.label20.Location = new System.Drawing.Point(397, 39);
            this.label20.Name = "label20";
            this.label20.Size = new System.Drawing.Size(11, 12);
            this.label20.TabIndex = 0;
            this.label20.Text = "9";
            // 
            // label55
            // 
            this.label55.AutoSize = true;
            this.label55.Location = new System.Drawing.Point(241, 180);
            this.label55.Name = "label55";
            this.label55.Size = new System.Drawing.Size(17, 12);
            this.label55.TabIndex = 0;
            this.label55.Text = "21";
            // 
            // label32
            // 
            this.label32.AutoSize = true;
            this.label32.Location = new System.Drawing.Point(243, 81);
            this.label32.Name = "label32";
            this.label32.Size = new System.Drawing.Size(17, 12);
            this.label32.TabIndex = 0;
            this.label32.Text = "21";
            // 
            // label54
            // 
            this.label54.AutoSize = true;
            this.label54.Location = new System.Drawing.Point(241, 138);
            this.label54.Name = "label54";
            this.label54.Size = new System.Drawing.Size(11, 12);
            this.label54.TabIndex = 0;
            this.label54.Text = "5";
            // 
            // label16
            // 
            this.label16.AutoSize = true;
            this.label16.Location = new System.Drawing.Point(243, 39);
            this.label16.Name = "label16";
            this.label16.Size = new System.Drawing.Size(11, 12);
            this.label16.TabIndex = 0;
            this.label16.Text = "5";
            // 
            // label53
            // 
            this.label53.AutoSize = true;
            this.label53.Location = new System.Drawing.Point(84, 180);
            this.label53.Name = "label53";
            this.label53.Size = new System.Drawing.Size(17, 12);
            this.label53.TabIndex = 0;
            this.label53.Text = "17";
            // 
            // label31
            // 
            this.label31.AutoSize = true;
            this.label31.Location = new System.Drawing.Point(86, 81);
            this.label31.Name = "label31";
            this.label31.Size = new System.Drawing.Size(17, 12);
            this.label31.TabIndex = 0;
            this.label31.Text = "17";
            // 
            // label52
            // 
            this.label52.AutoSize = true;
            this.label52.Location = new System.Drawing.Point(84, 138);
            this.label52.Name = "label52";
            this.label52.Size = new System.Drawing.Size(11, 12);
            this.label52.TabIndex = 0;
            this.label52.Text = "1";
            // 
            // label12
            // 
            this.label12.AutoSize = true;
            this.label12.Location = new System.Drawing.Point(86, 39);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(11, 12);
            this.label12.TabIndex = 0;
            this.label12.Text = "1";
            // 
            // label51
            // 
            this.label51.AutoSize = true;
            this.label51.Location = new System.Drawing.Point(520, 180);
            this.label51.Name = "label51";
            this.label51.Size = new System.Drawing.Size(17, 12);
            this.label51.TabIndex = 0;
            this.label51.Text = "28";
            // 
            // label30
            // 
            this.label30.AutoSize = true;
            this.label30.Location = new System.Drawing.Point(522, 81);
            this.label30.Name = "label30";
            this.label30.Size = new System.Drawing.Size(17, 12);
            this.label30.TabIndex = 0;
            this.label30.Text = "28";
            // 
            // label50
            // 
            this.label50.AutoSize = true;
            this.label50.Location = new System.Drawing.Point(520, 138);
            this.label50.Name = "label50";
            this.label50.Size = new System.Drawing.Size(17, 12);
            this.label50.TabIndex = 0;
            this.label50.Text = "12";
            // 
            // label23
            // 
            this.label23.AutoSize = true;
            this.label23.Location = new System.Drawing.Point(522, 39);
            this.label23.Name = "label23";
            this.label23.Size = new System.Drawing.Size(17, 12);
            this.label23.TabIndex = 0;
            this.label23.Text = "12";
            // 
            // label49
            // 
            this.label49.AutoSize = true;
            this.label49.Location = new System.Drawing.Point(360, 180);
            this.label49.Name = "label49";
            this.label49.Size = new System.Drawing.Size(17, 12);
            this.label49.TabIndex = 0;
            this.label49.Text = "24";
            // 
            // label29
            // 
            this.label29.AutoSize = true;
            this.label29.Location = new System.Drawing.Point(362, 81);
            this.label29.Name = "label29";
            this.label29.Size = new System.Drawing.Size(17, 12);
            this.label29.TabIndex = 0;
            this.label29.Text = "24";
            // 
            // label48
            // 
            this.label48.AutoSize = true;
            this.label48.Location = new System.Drawing.Point(360, 138);
            this.label48.Name = "label48";
            this.label48.Size = new System.Drawing.Size(11, 12);
            this.label48.TabIndex = 0;
            this.label48.Text = "8";
            // 
            // label19
            // 
            this.label19.AutoSize = true;
            this.label19.Location = new System.Drawing.Point(362, 39);
            this.label19.Name = "label19";
            this.label19.Size = new System.Drawing.Size(11, 12);
            this.label19.TabIndex = 0;
            this.label19.Text = "8";
            // 
            // label47
            // 
            this.label47.AutoSize = true;
            this.label47.Location = new System.Drawing.Point(206, 180);
            this.label47.Name = "label47";
            this.label47.Size = new System.Drawing.Size(17, 12);
            this.label47.TabIndex = 0;
            this.label47.Text = "20";
            // 
            // label28
            // 
            this.label28.AutoSize = true;
            this.label28.Location = new System.Drawing.Point(208, 81);
            this.label28.Name = "label28";
            this.label28.Size = new System.Drawing.Size(17, 12);
            this.label28.TabIndex = 0;
            this.label28.Text = "20";
            // 
            // label46
            // 
            this.label46.AutoSize = true;
            this.label46.Location = new System.Drawing.Point(206, 138);
            this.label46.Name = "label46";
            this.label46.Size = new System.Drawing.Size(11, 12);
            this.label46.TabIndex = 0;
            this.label46.Text = "4";
            // 
            // label15
            // 
            this.label15.AutoSize = true;
            this.label15.Location = new System.Drawing.Point(208, 39);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(11, 12);
            this.label15.TabIndex = 0;
            this.label15.Text = "4";
            // 
            // label45
            // 
            this.label45.AutoSize = true;
            this.label45.Location = new System.Drawing.Point(49, 180);
            this.label45.Name = "label45";
            this.label45.Size = new System.Drawing.Size(17, 12);
            this.label45.TabIndex = 0;
            this.label45.Text = "16";
            // 
            // label27
            // 
            this.label27.AutoSize = true;
            this.label27.Location = new System.Drawing.Point(51, 81);
            this.label27.Name = "label27";
            this.label27.Size = new System.Drawing.Size(17, 12);
            this.label27.TabIndex = 0;
            this.label27.Text = "16";
            // 
            // label44
            // 
            this.label44.AutoSize = true;
            this.label44.Location = new System.Drawing.Point(49, 138);
            this.label44.Name = "label44";
            this.label44.Size = new System.Drawing.Size(11, 12);
            this.label44.TabIndex = 0;
            this.label44.Text = "0";
            // 
            // label11
            // 
            this.label11.AutoSize = true;
            this.label11.Location = new System.Drawing.Point(51, 39);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(11, 12);
            this.label11.TabIndex = 0;
            this.label11.Text = "0";
            // 
            // label43
            // 
            this.label43.AutoSize = true;
            this.label43.Location = new System.Drawing.Point(19, 120);
            this.label43.Name = "label43";
            this.label43.Size = new System.Drawing.Size(77, 12);
            this.label43.TabIndex = 0;
            this.label43.Text = "TX(Rsp) Byte";
            // 
            // textBox_TX_31
            // 
            this.textBox_TX_31.Location = new System.Drawing.Point(618, 195);
            this.textBox_TX_31.Name = "textBox_TX_31";
            this.textBox_TX_31.ReadOnly = true;
            this.textBox_TX_31.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_31.TabIndex = 3;
            this.textBox_TX_31.Text = "--";
            // 
            // label10
            // 
            this.label10.AutoSize = true;
            this.label10.Location = new System.Drawing.Point(21, 21);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(77, 12);
            this.label10.TabIndex = 0;
            this.label10.Text = "RX(Cmd) Byte";
            // 
            // textBox_TX_15
            // 
            this.textBox_TX_15.Location = new System.Drawing.Point(618, 153);
            this.textBox_TX_15.Name = "textBox_TX_15";
            this.textBox_TX_15.ReadOnly = true;
            this.textBox_TX_15.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_15.TabIndex = 3;
            this.textBox_TX_15.Text = "--";
            // 
            // textBox_RX_31
            // 
            this.textBox_RX_31.Location = new System.Drawing.Point(620, 96);
            this.textBox_RX_31.Name = "textBox_RX_31";
            this.textBox_RX_31.ReadOnly = true;
            this.textBox_RX_31.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_31.TabIndex = 3;
            this.textBox_RX_31.Text = "--";
            // 
            // textBox_TX_27
            // 
            this.textBox_TX_27.Location = new System.Drawing.Point(458, 195);
            this.textBox_TX_27.Name = "textBox_TX_27";
            this.textBox_TX_27.ReadOnly = true;
            this.textBox_TX_27.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_27.TabIndex = 3;
            this.textBox_TX_27.Text = "--";
            // 
            // textBox_RX_15
            // 
            this.textBox_RX_15.Location = new System.Drawing.Point(620, 54);
            this.textBox_RX_15.Name = "textBox_RX_15";
            this.textBox_RX_15.ReadOnly = true;
            this.textBox_RX_15.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_15.TabIndex = 3;
            this.textBox_RX_15.Text = "--";
            // 
            // textBox_TX_11
            // 
            this.textBox_TX_11.Location = new System.Drawing.Point(458, 153);
            this.textBox_TX_11.Name = "textBox_TX_11";
            this.textBox_TX_11.ReadOnly = true;
            this.textBox_TX_11.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_11.TabIndex = 3;
            this.textBox_TX_11.Text = "--";
            // 
            // textBox_RX_27
            // 
            this.textBox_RX_27.Location = new System.Drawing.Point(460, 96);
            this.textBox_RX_27.Name = "textBox_RX_27";
            this.textBox_RX_27.ReadOnly = true;
            this.textBox_RX_27.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_27.TabIndex = 3;
            this.textBox_RX_27.Text = "--";
            // 
            // textBox_TX_23
            // 
            this.textBox_TX_23.Location = new System.Drawing.Point(304, 195);
            this.textBox_TX_23.Name = "textBox_TX_23";
            this.textBox_TX_23.ReadOnly = true;
            this.textBox_TX_23.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_23.TabIndex = 3;
            this.textBox_TX_23.Text = "--";
            // 
            // textBox_RX_11
            // 
            this.textBox_RX_11.Location = new System.Drawing.Point(460, 54);
            this.textBox_RX_11.Name = "textBox_RX_11";
            this.textBox_RX_11.ReadOnly = true;
            this.textBox_RX_11.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_11.TabIndex = 3;
            this.textBox_RX_11.Text = "--";
            // 
            // textBox_TX_7
            // 
            this.textBox_TX_7.Location = new System.Drawing.Point(304, 153);
            this.textBox_TX_7.Name = "textBox_TX_7";
            this.textBox_TX_7.ReadOnly = true;
            this.textBox_TX_7.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_7.TabIndex = 3;
            this.textBox_TX_7.Text = "--";
            // 
            // textBox_RX_23
            // 
            this.textBox_RX_23.Location = new System.Drawing.Point(306, 96);
            this.textBox_RX_23.Name = "textBox_RX_23";
            this.textBox_RX_23.ReadOnly = true;
            this.textBox_RX_23.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_23.TabIndex = 3;
            this.textBox_RX_23.Text = "--";
            // 
            // textBox_TX_19
            // 
            this.textBox_TX_19.Location = new System.Drawing.Point(147, 195);
            this.textBox_TX_19.Name = "textBox_TX_19";
            this.textBox_TX_19.ReadOnly = true;
            this.textBox_TX_19.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_19.TabIndex = 3;
            this.textBox_TX_19.Text = "--";
            // 
            // textBox_RX_7
            // 
            this.textBox_RX_7.Location = new System.Drawing.Point(306, 54);
            this.textBox_RX_7.Name = "textBox_RX_7";
            this.textBox_RX_7.ReadOnly = true;
            this.textBox_RX_7.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_7.TabIndex = 3;
            this.textBox_RX_7.Text = "--";
            // 
            // textBox_TX_3
            // 
            this.textBox_TX_3.Location = new System.Drawing.Point(147, 153);
            this.textBox_TX_3.Name = "textBox_TX_3";
            this.textBox_TX_3.ReadOnly = true;
            this.textBox_TX_3.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_3.TabIndex = 3;
            this.textBox_TX_3.Text = "--";
            // 
            // textBox_RX_19
            // 
            this.textBox_RX_19.Location = new System.Drawing.Point(149, 96);
            this.textBox_RX_19.Name = "textBox_RX_19";
            this.textBox_RX_19.ReadOnly = true;
            this.textBox_RX_19.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_19.TabIndex = 3;
            this.textBox_RX_19.Text = "--";
            // 
            // textBox_TX_30
            // 
            this.textBox_TX_30.Location = new System.Drawing.Point(583, 195);
            this.textBox_TX_30.Name = "textBox_TX_30";
            this.textBox_TX_30.ReadOnly = true;
            this.textBox_TX_30.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_30.TabIndex = 3;
            this.textBox_TX_30.Text = "--";
            // 
            // textBox_RX_3
            // 
            this.textBox_RX_3.Location = new System.Drawing.Point(149, 54);
            this.textBox_RX_3.Name = "textBox_RX_3";
            this.textBox_RX_3.ReadOnly = true;
            this.textBox_RX_3.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_3.TabIndex = 3;
            this.textBox_RX_3.Text = "--";
            // 
            // textBox_TX_14
            // 
            this.textBox_TX_14.Location = new System.Drawing.Point(583, 153);
            this.textBox_TX_14.Name = "textBox_TX_14";
            this.textBox_TX_14.ReadOnly = true;
            this.textBox_TX_14.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_14.TabIndex = 3;
            this.textBox_TX_14.Text = "--";
            // 
            // textBox_RX_30
            // 
            this.textBox_RX_30.Location = new System.Drawing.Point(585, 96);
            this.textBox_RX_30.Name = "textBox_RX_30";
            this.textBox_RX_30.ReadOnly = true;
            this.textBox_RX_30.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_30.TabIndex = 3;
            this.textBox_RX_30.Text = "--";
            // 
            // textBox_TX_26
            // 
            this.textBox_TX_26.Location = new System.Drawing.Point(423, 195);
            this.textBox_TX_26.Name = "textBox_TX_26";
            this.textBox_TX_26.ReadOnly = true;
            this.textBox_TX_26.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_26.TabIndex = 3;
            this.textBox_TX_26.Text = "--";
            // 
            // textBox_RX_14
            // 
            this.textBox_RX_14.Location = new System.Drawing.Point(585, 54);
            this.textBox_RX_14.Name = "textBox_RX_14";
            this.textBox_RX_14.ReadOnly = true;
            this.textBox_RX_14.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_14.TabIndex = 3;
            this.textBox_RX_14.Text = "--";
            // 
            // textBox_TX_10
            // 
            this.textBox_TX_10.Location = new System.Drawing.Point(423, 153);
            this.textBox_TX_10.Name = "textBox_TX_10";
            this.textBox_TX_10.ReadOnly = true;
            this.textBox_TX_10.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_10.TabIndex = 3;
            this.textBox_TX_10.Text = "--";
            // 
            // textBox_RX_26
            // 
            this.textBox_RX_26.Location = new System.Drawing.Point(425, 96);
            this.textBox_RX_26.Name = "textBox_RX_26";
            this.textBox_RX_26.ReadOnly = true;
            this.textBox_RX_26.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_26.TabIndex = 3;
            this.textBox_RX_26.Text = "--";
            // 
            // textBox_TX_22
            // 
            this.textBox_TX_22.Location = new System.Drawing.Point(269, 195);
            this.textBox_TX_22.Name = "textBox_TX_22";
            this.textBox_TX_22.ReadOnly = true;
            this.textBox_TX_22.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_22.TabIndex = 3;
            this.textBox_TX_22.Text = "--";
            // 
            // textBox_RX_10
            // 
            this.textBox_RX_10.Location = new System.Drawing.Point(425, 54);
            this.textBox_RX_10.Name = "textBox_RX_10";
            this.textBox_RX_10.ReadOnly = true;
            this.textBox_RX_10.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_10.TabIndex = 3;
            this.textBox_RX_10.Text = "--";
            // 
            // textBox_TX_6
            // 
            this.textBox_TX_6.Location = new System.Drawing.Point(269, 153);
            this.textBox_TX_6.Name = "textBox_TX_6";
            this.textBox_TX_6.ReadOnly = true;
            this.textBox_TX_6.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_6.TabIndex = 3;
            this.textBox_TX_6.Text = "--";
            // 
            // textBox_RX_22
            // 
            this.textBox_RX_22.Location = new System.Drawing.Point(271, 96);
            this.textBox_RX_22.Name = "textBox_RX_22";
            this.textBox_RX_22.ReadOnly = true;
            this.textBox_RX_22.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_22.TabIndex = 3;
            this.textBox_RX_22.Text = "--";
            // 
            // textBox_TX_18
            // 
            this.textBox_TX_18.Location = new System.Drawing.Point(112, 195);
            this.textBox_TX_18.Name = "textBox_TX_18";
            this.textBox_TX_18.ReadOnly = true;
            this.textBox_TX_18.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_18.TabIndex = 3;
            this.textBox_TX_18.Text = "--";
            // 
            // textBox_RX_6
            // 
            this.textBox_RX_6.Location = new System.Drawing.Point(271, 54);
            this.textBox_RX_6.Name = "textBox_RX_6";
            this.textBox_RX_6.ReadOnly = true;
            this.textBox_RX_6.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_6.TabIndex = 3;
            this.textBox_RX_6.Text = "--";
            // 
            // textBox_TX_2
            // 
            this.textBox_TX_2.Location = new System.Drawing.Point(112, 153);
            this.textBox_TX_2.Name = "textBox_TX_2";
            this.textBox_TX_2.ReadOnly = true;
            this.textBox_TX_2.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_2.TabIndex = 3;
            this.textBox_TX_2.Text = "--";
            // 
            // textBox_RX_18
            // 
            this.textBox_RX_18.Location = new System.Drawing.Point(114, 96);
            this.textBox_RX_18.Name = "textBox_RX_18";
            this.textBox_RX_18.ReadOnly = true;
            this.textBox_RX_18.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_18.TabIndex = 3;
            this.textBox_RX_18.Text = "--";
            // 
            // textBox_TX_29
            // 
            this.textBox_TX_29.Location = new System.Drawing.Point(548, 195);
            this.textBox_TX_29.Name = "textBox_TX_29";
            this.textBox_TX_29.ReadOnly = true;
            this.textBox_TX_29.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_29.TabIndex = 3;
            this.textBox_TX_29.Text = "--";
            // 
            // textBox_RX_2
            // 
            this.textBox_RX_2.Location = new System.Drawing.Point(114, 54);
            this.textBox_RX_2.Name = "textBox_RX_2";
            this.textBox_RX_2.ReadOnly = true;
            this.textBox_RX_2.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_2.TabIndex = 3;
            this.textBox_RX_2.Text = "--";
            // 
            // textBox_TX_13
            // 
            this.textBox_TX_13.Location = new System.Drawing.Point(548, 153);
            this.textBox_TX_13.Name = "textBox_TX_13";
            this.textBox_TX_13.ReadOnly = true;
            this.textBox_TX_13.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_13.TabIndex = 3;
            this.textBox_TX_13.Text = "--";
            // 
            // textBox_RX_29
            // 
            this.textBox_RX_29.Location = new System.Drawing.Point(550, 96);
            this.textBox_RX_29.Name = "textBox_RX_29";
            this.textBox_RX_29.ReadOnly = true;
            this.textBox_RX_29.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_29.TabIndex = 3;
            this.textBox_RX_29.Text = "--";
            // 
            // textBox_TX_25
            // 
            this.textBox_TX_25.Location = new System.Drawing.Point(388, 195);
            this.textBox_TX_25.Name = "textBox_TX_25";
            this.textBox_TX_25.ReadOnly = true;
            this.textBox_TX_25.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_25.TabIndex = 3;
            this.textBox_TX_25.Text = "--";
            // 
            // textBox_RX_13
            // 
            this.textBox_RX_13.Location = new System.Drawing.Point(550, 54);
            this.textBox_RX_13.Name = "textBox_RX_13";
            this.textBox_RX_13.ReadOnly = true;
            this.textBox_RX_13.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_13.TabIndex = 3;
            this.textBox_RX_13.Text = "--";
            // 
            // textBox_TX_9
            // 
            this.textBox_TX_9.Location = new System.Drawing.Point(388, 153);
            this.textBox_TX_9.Name = "textBox_TX_9";
            this.textBox_TX_9.ReadOnly = true;
            this.textBox_TX_9.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_9.TabIndex = 3;
            this.textBox_TX_9.Text = "--";
            // 
            // textBox_RX_25
            // 
            this.textBox_RX_25.Location = new System.Drawing.Point(390, 96);
            this.textBox_RX_25.Name = "textBox_RX_25";
            this.textBox_RX_25.ReadOnly = true;
            this.textBox_RX_25.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_25.TabIndex = 3;
            this.textBox_RX_25.Text = "--";
            // 
            // textBox_TX_28
            // 
            this.textBox_TX_28.Location = new System.Drawing.Point(513, 195);
            this.textBox_TX_28.Name = "textBox_TX_28";
            this.textBox_TX_28.ReadOnly = true;
            this.textBox_TX_28.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_28.TabIndex = 3;
            this.textBox_TX_28.Text = "--";
            // 
            // textBox_RX_9
            // 
            this.textBox_RX_9.Location = new System.Drawing.Point(390, 54);
            this.textBox_RX_9.Name = "textBox_RX_9";
            this.textBox_RX_9.ReadOnly = true;
            this.textBox_RX_9.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_9.TabIndex = 3;
            this.textBox_RX_9.Text = "--";
            // 
            // textBox_TX_12
            // 
            this.textBox_TX_12.Location = new System.Drawing.Point(513, 153);
            this.textBox_TX_12.Name = "textBox_TX_12";
            this.textBox_TX_12.ReadOnly = true;
            this.textBox_TX_12.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_12.TabIndex = 3;
            this.textBox_TX_12.Text = "--";
            // 
            // textBox_RX_28
            // 
            this.textBox_RX_28.Location = new System.Drawing.Point(515, 96);
            this.textBox_RX_28.Name = "textBox_RX_28";
            this.textBox_RX_28.ReadOnly = true;
            this.textBox_RX_28.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_28.TabIndex = 3;
            this.textBox_RX_28.Text = "--";
            // 
            // textBox_TX_24
            // 
            this.textBox_TX_24.Location = new System.Drawing.Point(353, 195);
            this.textBox_TX_24.Name = "textBox_TX_24";
            this.textBox_TX_24.ReadOnly = true;
            this.textBox_TX_24.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_24.TabIndex = 3;
            this.textBox_TX_24.Text = "--";
            // 
            // textBox_RX_12
            // 
            this.textBox_RX_12.Location = new System.Drawing.Point(515, 54);
            this.textBox_RX_12.Name = "textBox_RX_12";
            this.textBox_RX_12.ReadOnly = true;
            this.textBox_RX_12.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_12.TabIndex = 3;
            this.textBox_RX_12.Text = "--";
            // 
            // textBox_TX_8
            // 
            this.textBox_TX_8.Location = new System.Drawing.Point(353, 153);
            this.textBox_TX_8.Name = "textBox_TX_8";
            this.textBox_TX_8.ReadOnly = true;
            this.textBox_TX_8.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_8.TabIndex = 3;
            this.textBox_TX_8.Text = "--";
            // 
            // textBox_RX_24
            // 
            this.textBox_RX_24.Location = new System.Drawing.Point(355, 96);
            this.textBox_RX_24.Name = "textBox_RX_24";
            this.textBox_RX_24.ReadOnly = true;
            this.textBox_RX_24.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_24.TabIndex = 3;
            this.textBox_RX_24.Text = "--";
            // 
            // textBox_TX_21
            // 
            this.textBox_TX_21.Location = new System.Drawing.Point(234, 195);
            this.textBox_TX_21.Name = "textBox_TX_21";
            this.textBox_TX_21.ReadOnly = true;
            this.textBox_TX_21.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_21.TabIndex = 3;
            this.textBox_TX_21.Text = "--";
            // 
            // textBox_RX_8
            // 
            this.textBox_RX_8.Location = new System.Drawing.Point(355, 54);
            this.textBox_RX_8.Name = "textBox_RX_8";
            this.textBox_RX_8.ReadOnly = true;
            this.textBox_RX_8.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_8.TabIndex = 3;
            this.textBox_RX_8.Text = "--";
            // 
            // textBox_TX_5
            // 
            this.textBox_TX_5.Location = new System.Drawing.Point(234, 153);
            this.textBox_TX_5.Name = "textBox_TX_5";
            this.textBox_TX_5.ReadOnly = true;
            this.textBox_TX_5.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_5.TabIndex = 3;
            this.textBox_TX_5.Text = "--";
            // 
            // textBox_RX_21
            // 
            this.textBox_RX_21.Location = new System.Drawing.Point(236, 96);
            this.textBox_RX_21.Name = "textBox_RX_21";
            this.textBox_RX_21.ReadOnly = true;
            this.textBox_RX_21.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_21.TabIndex = 3;
            this.textBox_RX_21.Text = "--";
            // 
            // textBox_TX_20
            // 
            this.textBox_TX_20.Location = new System.Drawing.Point(199, 195);
            this.textBox_TX_20.Name = "textBox_TX_20";
            this.textBox_TX_20.ReadOnly = true;
            this.textBox_TX_20.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_20.TabIndex = 3;
            this.textBox_TX_20.Text = "--";
            // 
            // textBox_RX_5
            // 
            this.textBox_RX_5.Location = new System.Drawing.Point(236, 54);
            this.textBox_RX_5.Name = "textBox_RX_5";
            this.textBox_RX_5.ReadOnly = true;
            this.textBox_RX_5.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_5.TabIndex = 3;
            this.textBox_RX_5.Text = "--";
            // 
            // textBox_TX_4
            // 
            this.textBox_TX_4.Location = new System.Drawing.Point(199, 153);
            this.textBox_TX_4.Name = "textBox_TX_4";
            this.textBox_TX_4.ReadOnly = true;
            this.textBox_TX_4.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_4.TabIndex = 3;
            this.textBox_TX_4.Text = "--";
            // 
            // textBox_RX_20
            // 
            this.textBox_RX_20.Location = new System.Drawing.Point(201, 96);
            this.textBox_RX_20.Name = "textBox_RX_20";
            this.textBox_RX_20.ReadOnly = true;
            this.textBox_RX_20.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_20.TabIndex = 3;
            this.textBox_RX_20.Text = "--";
            // 
            // textBox_TX_17
            // 
            this.textBox_TX_17.Location = new System.Drawing.Point(77, 195);
            this.textBox_TX_17.Name = "textBox_TX_17";
            this.textBox_TX_17.ReadOnly = true;
            this.textBox_TX_17.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_17.TabIndex = 3;
            this.textBox_TX_17.Text = "--";
            // 
            // textBox_RX_4
            // 
            this.textBox_RX_4.Location = new System.Drawing.Point(201, 54);
            this.textBox_RX_4.Name = "textBox_RX_4";
            this.textBox_RX_4.ReadOnly = true;
            this.textBox_RX_4.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_4.TabIndex = 3;
            this.textBox_RX_4.Text = "--";
            // 
            // textBox_TX_1
            // 
            this.textBox_TX_1.Location = new System.Drawing.Point(77, 153);
            this.textBox_TX_1.Name = "textBox_TX_1";
            this.textBox_TX_1.ReadOnly = true;
            this.textBox_TX_1.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_1.TabIndex = 3;
            this.textBox_TX_1.Text = "--";
            // 
            // textBox_RX_17
            // 
            this.textBox_RX_17.Location = new System.Drawing.Point(79, 96);
            this.textBox_RX_17.Name = "textBox_RX_17";
            this.textBox_RX_17.ReadOnly = true;
            this.textBox_RX_17.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_17.TabIndex = 3;
            this.textBox_RX_17.Text = "--";
            // 
            // textBox_TX_16
            // 
            this.textBox_TX_16.Location = new System.Drawing.Point(42, 195);
            this.textBox_TX_16.Name = "textBox_TX_16";
            this.textBox_TX_16.ReadOnly = true;
            this.textBox_TX_16.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_16.TabIndex = 3;
            this.textBox_TX_16.Text = "--";
            // 
            // textBox_RX_1
            // 
            this.textBox_RX_1.Location = new System.Drawing.Point(79, 54);
            this.textBox_RX_1.Name = "textBox_RX_1";
            this.textBox_RX_1.ReadOnly = true;
            this.textBox_RX_1.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_1.TabIndex = 3;
            this.textBox_RX_1.Text = "--";
            // 
            // textBox_TX_0
            // 
            this.textBox_TX_0.Location = new System.Drawing.Point(42, 153);
            this.textBox_TX_0.Name = "textBox_TX_0";
            this.textBox_TX_0.ReadOnly = true;
            this.textBox_TX_0.Size = new System.Drawing.Size(29, 21);
            this.textBox_TX_0.TabIndex = 3;
            this.textBox_TX_0.Text = "--";
            // 
            // textBox_RX_16
            // 
            this.textBox_RX_16.Location = new System.Drawing.Point(44, 96);
            this.textBox_RX_16.Name = "textBox_RX_16";
            this.textBox_RX_16.ReadOnly = true;
            this.textBox_RX_16.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_16.TabIndex = 3;
            this.textBox_RX_16.Text = "--";
            // 
            // textBox_RX_0
            // 
            this.textBox_RX_0.Location = new System.Drawing.Point(44, 54);
            this.textBox_RX_0.Name = "textBox_RX_0";
            this.textBox_RX_0.ReadOnly = true;
            this.textBox_RX_0.Size = new System.Drawing.Size(29, 21);
            this.textBox_RX_0.TabIndex = 3;
            this.textBox_RX_0.Text = "--";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(33, 222);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(41, 12);
            this.label1.TabIndex = 2;
            this.label1.Text = "Status";
            // 
            // textBox_Status
            // 
            this.textBox_Status.Location = new System.Drawing.Point(81, 218);
            this.textBox_Status.Name = "textBox_Status";
            this.textBox_Status.ReadOnly = true;
            this.textBox_Status.Size = new System.Drawing.Size(89, 21);
            this.textBox_Status.TabIndex = 3;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(33, 249);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(35, 12);
            this.label2.TabIndex = 2;
            this.label2.Text = "Phase";
            // 
            // textBox_Phase
            // 
            this.textBox_Phase.Location = new System.Drawing.Point(81, 245);
            this.textBox_Phase.Name = "textBox_Phase";
            this.textBox_Phase.ReadOnly = true;
            this.textBox_Phase.Size = new System.Drawing.Size(89, 21);
            this.textBox_Phase.TabIndex = 3;
            // 
            // radioButton_16byte
            // 
            this.radioButton_16byte.AutoSize = true;
            this.radioButton_16byte.Checked = true;
            this.radioButton_16byte.Location = new System.Drawing.Point(21, 20);
            this.radioButton_16byte.Name = "radioButton_16byte";
            this.radioButton_16byte.Size = new System.Drawing.Size(95, 16);
            this.radioButton_16byte.TabIndex = 0;
            this.radioButton_16byte.TabStop = true;
            this.radioButton_16byte.Text = "16 byte mode";
            this.radioButton_16byte.UseVisualStyleBackColor = true;
            // 
            // radioButton_32byte
            // 
            this.radioButton_32byte.AutoSize = true;
            this.radioButton_32byte.Enabled = false;
            this.radioButton_32byte.Location = new System.Drawing.Point(21, 42);
            this.radioButton_32byte.Name = "radioButton_32byte";
            this.radioButton_32byte.Size = new System.Drawing.Size(95, 16);
            this.radioButton_32byte.TabIndex = 0;
            this.radioButton_32byte.Text = "32 byte mode";
            this.radioButton_32byte.UseVisualStyleBackColor = true;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.radioButton_32byte);
            this.groupBox1.Controls.Add(this.radioButton_16byte);
            this.groupBox1.Location = new System.Drawing.Point(12, 12);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(200, 74);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Log Mode";
            // 
            // comboBox_nodeid
            // 
            this.comboBox_nodeid.FormattingEnabled = true;
            this.comboBox_nodeid.Location = new System.Drawing.Point(286, 17);
            this.comboBox_nodeid.Name = "comboBox_nodeid";
            this.comboBox_nodeid.Size = new System.Drawing.Size(121, 20);
            this.comboBox_nodeid.TabIndex = 9;
            // 
            // label76
            // 
            this.label76.AutoSize = true;
            this.label76.Location = new System.Drawing.Point(228, 21);
            this.label76.Name = "label76";
            this.label76.Size = new System.Drawing.Size(53, 12);
            this.label76.TabIndex = 8;
            this.label76.Text = "Node Id:";
            // 
            // RTEXLogReaderForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(693, 530);
            this.Controls.Add(this.comboBox_nodeid);
            this.Controls.Add(this.label76);
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.textBox_Phase);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.textBox_Status);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.button_check);
            this.Controls.Add(this.button_savelog);
            this.Controls.Add(this.button_start);
            this.Controls.Add(this.groupBox1);
            this.MaximizeBox = false;
            this.Name = "RTEXLogReaderForm";
            this.Text = "Log Reader";
            this.Load += new System.EventHandler(this.RTEXLogReaderForm_Load);
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button button_start;
        private System.Windows.Forms.Button button_savelog;
        private System.Windows.Forms.Button button_check;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.ComboBox comboBox_byte;
        private System.Windows.Forms.RadioButton radioButton_send;
        private System.Windows.Forms.RadioButton radioButton_recv;
        private System.Windows.Forms.TextBox textBox_stopcount;
        private System.Windows.Forms.TextBox textBox_conditiondata;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.TextBox textBox_maskdata;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.CheckBox checkBox_stopcondition;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.Label label75;
        private System.Windows.Forms.Label label42;
        private System.Windows.Forms.Label label74;
        private System.Windows.Forms.Label label26;
        private System.Windows.Forms.Label label73;
        private System.Windows.Forms.Label label41;
        private System.Windows.Forms.Label label72;
        private System.Windows.Forms.Label label22;
        private System.Windows.Forms.Label label71;
        private System.Windows.Forms.Label label40;
        private System.Windows.Forms.Label label70;
        private System.Windows.Forms.Label label18;
        private System.Windows.Forms.Label label69;
        private System.Windows.Forms.Label label39;
        private System.Windows.Forms.Label label68;
        private System.Windows.Forms.Label label14;
        private System.Windows.Forms.Label label67;
        private System.Windows.Forms.Label label38;
        private System.Windows.Forms.Label label66;
        private System.Windows.Forms.Label label25;
        private System.Windows.Forms.Label label65;
        private System.Windows.Forms.Label label37;
        private System.Windows.Forms.Label label64;
        private System.Windows.Forms.Label label21;
        private System.Windows.Forms.Label label63;
        private System.Windows.Forms.Label label36;
        private System.Windows.Forms.Label label62;
        private System.Windows.Forms.Label label17;
        private System.Windows.Forms.Label label61;
        private System.Windows.Forms.Label label35;
        private System.Windows.Forms.Label label60;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.Label label59;
        private System.Windows.Forms.Label label34;
        private System.Windows.Forms.Label label58;
        private System.Windows.Forms.Label label24;
        private System.Windows.Forms.Label label57;
        private System.Windows.Forms.Label label33;
        private System.Windows.Forms.Label label56;
        private System.Windows.Forms.Label label20;
        private System.Windows.Forms.Label label55;
        private System.Windows.Forms.Label label32;
        private System.Windows.Forms.Label label54;
        private System.Windows.Forms.Label label16;
        private System.Windows.Forms.Label label53;
        private System.Windows.Forms.Label label31;
        private System.Windows.Forms.Label label52;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.Label label51;
        private System.Windows.Forms.Label label30;
        private System.Windows.Forms.Label label50;
        private System.Windows.Forms.Label label23;
        private System.Windows.Forms.Label label49;
        private System.Windows.Forms.Label label29;
        private System.Windows.Forms.Label label48;
        private System.Windows.Forms.Label label19;
        private System.Windows.Forms.Label label47;
        private System.Windows.Forms.Label label28;
        private System.Windows.Forms.Label label46;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.Label label45;
        private System.Windows.Forms.Label label27;
        private System.Windows.Forms.Label label44;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Label label43;
        private System.Windows.Forms.TextBox textBox_TX_31;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.TextBox textBox_TX_15;
        private System.Windows.Forms.TextBox textBox_RX_31;
        private System.Windows.Forms.TextBox textBox_TX_27;
        private System.Windows.Forms.TextBox textBox_RX_15;
        private System.Windows.Forms.TextBox textBox_TX_11;
        private System.Windows.Forms.TextBox textBox_RX_27;
        private System.Windows.Forms.TextBox textBox_TX_23;
        private System.Windows.Forms.TextBox textBox_RX_11;
        private System.Windows.Forms.TextBox textBox_TX_7;
        private System.Windows.Forms.TextBox textBox_RX_23;
        private System.Windows.Forms.TextBox textBox_TX_19;
        private System.Windows.Forms.TextBox textBox_RX_7;
        private System.Windows.Forms.TextBox textBox_TX_3;
        private System.Windows.Forms.TextBox textBox_RX_19;
        private System.Windows.Forms.TextBox textBox_TX_30;
        private System.Windows.Forms.TextBox textBox_RX_3;
        private System.Windows.Forms.TextBox textBox_TX_14;
        private System.Windows.Forms.TextBox textBox_RX_30;
        private System.Windows.Forms.TextBox textBox_TX_26;
        private System.Windows.Forms.TextBox textBox_RX_14;
        private System.Windows.Forms.TextBox textBox_TX_10;
        private System.Windows.Forms.TextBox textBox_RX_26;
        private System.Windows.Forms.TextBox textBox_TX_22;
        private System.Windows.Forms.TextBox textBox_RX_10;
        private System.Windows.Forms.TextBox textBox_TX_6;
        private System.Windows.Forms.TextBox textBox_RX_22;
        private System.Windows.Forms.TextBox textBox_TX_18;
        private System.Windows.Forms.TextBox textBox_RX_6;
        private System.Windows.Forms.TextBox textBox_TX_2;
        private System.Windows.Forms.TextBox textBox_RX_18;
        private System.Windows.Forms.TextBox textBox_TX_29;
        private System.Windows.Forms.TextBox textBox_RX_2;
        private System.Windows.Forms.TextBox textBox_TX_13;
        private System.Windows.Forms.TextBox textBox_RX_29;
        private System.Windows.Forms.TextBox textBox_TX_25;
        private System.Windows.Forms.TextBox textBox_RX_13;
        private System.Windows.Forms.TextBox textBox_TX_9;
        private System.Windows.Forms.TextBox textBox_RX_25;
        private System.Windows.Forms.TextBox textBox_TX_28;
        private System.Windows.Forms.TextBox textBox_RX_9;
        private System.Windows.Forms.TextBox textBox_TX_12;
        private System.Windows.Forms.TextBox textBox_RX_28;
        private System.Windows.Forms.TextBox textBox_TX_24;
        private System.Windows.Forms.TextBox textBox_RX_12;
        private System.Windows.Forms.TextBox textBox_TX_8;
        private System.Windows.Forms.TextBox textBox_RX_24;
        private System.Windows.Forms.TextBox textBox_TX_21;
        private System.Windows.Forms.TextBox textBox_RX_8;
        private System.Windows.Forms.TextBox textBox_TX_5;
        private System.Windows.Forms.TextBox textBox_RX_21;
        private System.Windows.Forms.TextBox textBox_TX_20;
        private System.Windows.Forms.TextBox textBox_RX_5;
        private System.Windows.Forms.TextBox textBox_TX_4;
        private System.Windows.Forms.TextBox textBox_RX_20;
        private System.Windows.Forms.TextBox textBox_TX_17;
        private System.Windows.Forms.TextBox textBox_RX_4;
        private System.Windows.Forms.TextBox textBox_TX_1;
        private System.Windows.Forms.TextBox textBox_RX_17;
        private System.Windows.Forms.TextBox textBox_TX_16;
        private System.Windows.Forms.TextBox textBox_RX_1;
        private System.Windows.Forms.TextBox textBox_TX_0;
        private System.Windows.Forms.TextBox textBox_RX_16;
        private System.Windows.Forms.TextBox textBox_RX_0;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox textBox_Status;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox textBox_Phase;
        private System.Windows.Forms.RadioButton radioButton_16byte;
        private System.Windows.Forms.RadioButton radioButton_32byte;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.ComboBox comboBox_nodeid;
        private System.Windows.Forms.Label label76;
    }
}
