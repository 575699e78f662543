''' <summary>
''' Drives a motion control card from a form. The load handler initialises the card, stores a card
''' number in _CardID and starts a timer, and every other handler passes _CardID as the first
''' argument of its card calls. Buttons zero axes 0 to 2, run a three-axis line move on coordinate
''' system 0, configure, fill, enable and force comparator 0, set up and reset latch channels 0 and
''' 1, and stop coordinate systems 0 and 1. Each timer tick polls speed and position of axes 0 to 2
''' and the latch flag of channel 0 into the form. Configuring comparator 0 clears its points, so
''' button1 must run before button2.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Card number shared by every handler. It is set only in Form1_Load, so the other handlers act
    ''' on it only after load has run.
    ''' </summary>
    Public _CardID As Short
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim ConfiguredCardNum As Short
        Dim CardIDArray As UInteger = Nothing
        Dim CardTypeArray As Short = Nothing
        ' The init return is taken as the number of cards. A count outside 1 to 8 only shows a
        ' message, and loading still queries the card list with that count.
        ConfiguredCardNum = ModuleCard.dmc_board_init()
        If (ConfiguredCardNum <= 0 Or ConfiguredCardNum > 8) Then
            MsgBox("初始化LTDMC卡失败！", MsgBoxStyle.OkOnly, "出错")
        End If
        ModuleCard.dmc_get_CardInfList(ConfiguredCardNum, CardIDArray, CardTypeArray)
        _CardID = CardTypeArray
        ' The timer starts only after _CardID is set, so the first tick already reads from that
        ' card.
        Timer1.Start()
    End Sub

    Private Sub ContiStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContiStart.Click
        Dim Dim_X As UShort = 0
        Dim Dim_Y As UShort = 1
        Dim Dim_Z As UShort = 2
        Dim Dim_W As UShort = 3  '四轴，为了成熟起见，例程以四轴为例
        Dim map() As UShort = {Dim_X, Dim_Y, Dim_Z}
        Dim cardMapIndex As UShort = 0
        ' Axes 0, 1 and 2 are zeroed before the move, so the line below starts from position 0 on
        ' each axis.
        ModuleCard.dmc_set_position(_CardID, Dim_X, 0)
        ModuleCard.dmc_set_position(_CardID, Dim_Y, 0)
        ModuleCard.dmc_set_position(_CardID, Dim_Z, 0)
        ' Sets the profile for coordinate system 0. Only the maximum speed comes from the form
        ' (MaxVel); every other value is fixed.
        ModuleCard.dmc_set_vector_profile_multicoor(_CardID, cardMapIndex, 0.0, MaxVel.Value, 0.1, 0.0, 0.0)
        ' Moves the three axes listed as 0, 1 and 2 on coordinate system 0, with 20000 pulses
        ' given for each.
        ModuleCard.dmc_line_multicoor(_CardID, cardMapIndex, 3, New UShort() {0, 1, 2}, New Integer() {20000, 20000, 20000}, 1)
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Each tick reads axes 0 to 2, the same axes the move and ZeroPos use.
        Dim currentSpeedX As Double = ModuleCard.dmc_read_current_speed(_CardID, 0)
        XActVel.Text = currentSpeedX.ToString() + " Pluse/s"
        Dim currentSpeedY As Double = ModuleCard.dmc_read_current_speed(_CardID, 1)
        YActVel.Text = currentSpeedY.ToString() + " Pluse/s"
        Dim currentSpeedZ As Double = ModuleCard.dmc_read_current_speed(_CardID, 2)
        ZActVel.Text = currentSpeedZ.ToString() + " Pluse/s"
        Dim currentPosX As Double = ModuleCard.dmc_get_position(_CardID, 0)
        XActPos.Text = currentPosX.ToString() + " Pluse"
        Dim currentPosY As Double = ModuleCard.dmc_get_position(_CardID, 1)
        YActPos.Text = currentPosY.ToString() + " Pluse"
        Dim currentPosZ As Double = ModuleCard.dmc_get_position(_CardID, 2)
        ZActPos.Text = currentPosZ.ToString() + " Pluse"

        ' Only latch channel 0 is polled here, although button7 sets up channels 0 and 1.
        Dim latchCount As Short = ModuleCard.dmc_get_latch_flag(_CardID, 0)
        textBox1.Text = latchCount.ToString()
    End Sub

    Private Sub ZeroPos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZeroPos.Click
        ' Sets the position counters of axes 0 to 2 to 0; the timer shows the new values on its
        ' next tick.
        ModuleCard.dmc_set_position(_CardID, 0, 0)
        ModuleCard.dmc_set_position(_CardID, 1, 0)
        ModuleCard.dmc_set_position(_CardID, 2, 0)
    End Sub

    Private Sub button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button5.Click
        Dim comparatorId As Short = 0
        Dim enable As Short = 0
        ' Enables comparator 0, the same id that button1 configures and button2 fills.
        ModuleCard.dmc_hcmp_2d_set_enable(_CardID, comparatorId, 1)
    End Sub

    Private Sub button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button1.Click
        Dim comparatorId As UShort = 0
        Dim coorId As UShort = 0
        Dim coorChannelX As UShort = 0
        Dim coorChannelY As UShort = 0
        Dim picthX As UShort = 1
        Dim distance_offset As UShort = 0
        Dim distance_range As Integer = 1000000
        Dim count_min As UShort = 0
        Dim port As Integer = 14
        Dim levelValue As Double = 0
        Dim reserved As UShort = 0
        Dim iRtn As Short = 0
        Dim ltcEnableX As Integer = 0
        Dim picthY As Integer = 50
        Dim error_compensation As UShort = 0

        ' Clearing first discards any points that button2 added before this click.
        iRtn = ModuleCard.dmc_hcmp_2d_clear_points(_CardID, comparatorId)
        ' Binds comparator 0 to coordinate system 0 with output port 14. Values are matched by
        ' argument position, so the order of the locals in this call matters.
        iRtn = ModuleCard.dmc_hcmp_2d_set_config(_CardID, comparatorId, coorId, coorChannelX, coorChannelY, picthX, distance_offset, picthY, error_compensation, distance_range, count_min, levelValue, ltcEnableX, port, reserved)


    End Sub

    Private Sub button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button2.Click
        Dim comparatorId As UShort = 0
        Dim iRtn As Short = 0

        ' The eight points trace a closed octagon around (1500, 1500). They put two points on each
        ' side of the square from 0 to 3000, for example (0, 1000) and (0, 2000) on one side.
        iRtn = ModuleCard.dmc_hcmp_2d_add_point(_CardID, comparatorId, 0, 1000)
        iRtn = ModuleCard.dmc_hcmp_2d_add_point(_CardID, comparatorId, 0, 2000)
        iRtn = ModuleCard.dmc_hcmp_2d_add_point(_CardID, comparatorId, 1000, 3000)
        iRtn = ModuleCard.dmc_hcmp_2d_add_point(_CardID, comparatorId, 2000, 3000)
        iRtn = ModuleCard.dmc_hcmp_2d_add_point(_CardID, comparatorId, 3000, 2000)
        iRtn = ModuleCard.dmc_hcmp_2d_add_point(_CardID, comparatorId, 3000, 1000)
        iRtn = ModuleCard.dmc_hcmp_2d_add_point(_CardID, comparatorId, 2000, 0)
        iRtn = ModuleCard.dmc_hcmp_2d_add_point(_CardID, comparatorId, 1000, 0)
    End Sub

    Private Sub button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button4.Click
        ' Forces the output of comparator 0 with the value 1.
        ModuleCard.dmc_hcmp_2d_force_output(_CardID, 0, 1)
    End Sub

    Private Sub button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button7.Click
        Dim latchChX As UShort = 0
        Dim latchChY As UShort = 1
        Dim pe_Logic As UShort = 0
        Dim time As Double = 100.0
        Dim latch_Source As UShort = 2
        Dim LatchChFilterTime As UShort = 0

        ' Channels 0 and 1 get identical settings: logic 0 and time 100.0, then source 2 and
        ' filter 0. Their flags are reset last, so the flag polled by the timer starts from a
        ' reset state.
        ModuleCard.dmc_set_ltc_mode(_CardID, latchChX, pe_Logic, 0, time)
        ModuleCard.dmc_set_ltc_mode(_CardID, latchChY, pe_Logic, 0, time)

        ModuleCard.dmc_set_latch_mode(_CardID, latchChX, latch_Source, latchChFilterTime, 0)
        ModuleCard.dmc_set_latch_mode(_CardID, latchChY, latch_Source, latchChFilterTime, 0)

        dmc_reset_latch_flag(_CardID, latchChX)
        dmc_reset_latch_flag(_CardID, latchChY)

    End Sub


    Private Sub button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button3.Click
        Dim latchChX As UShort = 0
        Dim latchChY As UShort = 1
        ' Resets only the flags of channels 0 and 1 and leaves the latch setup from button7 as it
        ' was.
        dmc_reset_latch_flag(_CardID, latchChX)
        dmc_reset_latch_flag(_CardID, latchChY)
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal se As System.EventArgs) Handles Button6.Click
        ' Stops coordinate systems 0 and 1, while the move button only starts system 0.
        ModuleCard.dmc_stop_multicoor(_CardID, 0, 0)
        ModuleCard.dmc_stop_multicoor(_CardID, 1, 0)
    End Sub
End Class
