''' <summary>
''' The bench form's jobs, done through its buttons as a user would, against the simulated card
''' (default card set: card 0 is a pulse card). Timer1 shows speeds, positions and the latch count.
''' </summary>
Public Class Form1Tests

    Private Shared Function Open() As Form1
        Dim form As New Form1()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Private Shared Function Find(Of T As Control)(form As Form1, name As String) As T
        Return DirectCast(form.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Sub Press(form As Form1, name As String)
        Find(Of Button)(form, name).PerformClick()
    End Sub

    ''' <summary>
    ''' Lets the form run (timer ticks) until the condition holds or the time is up.
    ''' </summary>
    Private Shared Function WaitFor(condition As Func(Of Boolean), seconds As Double) As Boolean
        Dim watch = Stopwatch.StartNew()
        While watch.Elapsed.TotalSeconds < seconds
            Application.DoEvents()
            If condition() Then Return True
            Threading.Thread.Sleep(20)
        End While
        Return condition()
    End Function

    Private Shared Function Shows(form As Form1, name As String, text As String) As Boolean
        Return Find(Of TextBox)(form, name).Text = text
    End Function

    ''' <summary>
    ''' Runs the line move at a high top speed and waits for all three axes to reach 20000.
    ''' </summary>
    Private Shared Sub RunLine(form As Form1)
        Find(Of NumericUpDown)(form, "MaxVel").Value = 200000
        Press(form, "ContiStart")
        Assert.True(WaitFor(Function() Shows(form, "XActPos", "20000 Pluse") AndAlso Shows(form, "YActPos", "20000 Pluse") AndAlso Shows(form, "ZActPos", "20000 Pluse"), 10))
    End Sub

    <Fact>
    Public Sub Load_InitsTheCardAndStartsTheDisplay()
        ' A closed card takes no position; only the card Load opens shows the one set here.
        LTDMC.dmc_board_close()
        Dim form = Open()
        Try
            LTDMC.dmc_set_position(0, 0, 4321)
            Assert.True(WaitFor(Function() Shows(form, "XActPos", "4321 Pluse"), 5))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Load_TooManyCards_ShowsTheErrorBoxAndGoesOn()
        Dim setting = Environment.GetEnvironmentVariable("LTDMC_SIM_CARDS")
        Dim titles As New List(Of String)
        ' Closes the error box as soon as it is up, noting its title.
        Dim closer As New Timer With {.Interval = 50}
        AddHandler closer.Tick, Sub()
                                    For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) Not TypeOf f Is Form1).ToList()
                                        titles.Add(box.Text)
                                        box.Close()
                                    Next
                                End Sub
        Environment.SetEnvironmentVariable("LTDMC_SIM_CARDS", String.Join(",", Enumerable.Repeat("0x3800", 9)))
        LTDMC.dmc_board_close()
        closer.Start()
        Dim form As Form1 = Nothing
        Try
            form = Open()
            Assert.Equal({"出错"}, titles)
            Assert.True(WaitFor(Function() Find(Of TextBox)(form, "XActVel").Text.EndsWith(" Pluse/s"), 5))
        Finally
            closer.Stop()
            Environment.SetEnvironmentVariable("LTDMC_SIM_CARDS", setting)
            LTDMC.dmc_board_close()
            If form IsNot Nothing Then form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub StartLine_MovesXYZTo20000()
        Dim form = Open()
        Try
            Find(Of NumericUpDown)(form, "MaxVel").Value = 50000
            Press(form, "ContiStart")
            Assert.True(WaitFor(Function() Not Shows(form, "YActVel", "0 Pluse/s") AndAlso Not Shows(form, "YActVel", ""), 5))
            Assert.True(WaitFor(Function() Shows(form, "XActPos", "20000 Pluse") AndAlso Shows(form, "YActPos", "20000 Pluse") AndAlso Shows(form, "ZActPos", "20000 Pluse"), 10))
            Assert.True(WaitFor(Function() Shows(form, "ZActVel", "0 Pluse/s"), 2))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Stop_EndsTheLineMoveShortOfItsTarget()
        Dim form = Open()
        Try
            Press(form, "ContiStart")
            Assert.True(WaitFor(Function() LTDMC.dmc_get_position(0, 0) > 0, 5))
            Press(form, "Button6")
            Assert.Equal(CShort(1), LTDMC.dmc_check_done_multicoor(0, 0))
            Dim stoppedAt = LTDMC.dmc_get_position(0, 0)
            Assert.True(WaitFor(Function() Shows(form, "XActVel", "0 Pluse/s") AndAlso Shows(form, "XActPos", stoppedAt & " Pluse"), 2))
            Assert.InRange(stoppedAt, 1, 19999)
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ZeroPositions_SetsXYZTo0()
        Dim form = Open()
        Try
            RunLine(form)
            Press(form, "ZeroPos")
            Assert.True(WaitFor(Function() Shows(form, "XActPos", "0 Pluse") AndAlso Shows(form, "YActPos", "0 Pluse") AndAlso Shows(form, "ZActPos", "0 Pluse"), 2))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Comparator_ConfigureAddPointsEnable()
        Dim form = Open()
        Try
            Press(form, "button2")
            Press(form, "button1")
            Press(form, "button2")
            Press(form, "button5")
            Dim remained, runned As Integer
            Dim x, y As Double
            Dim state, outbit As UShort
            Assert.Equal(CShort(0), LTDMC.dmc_hcmp_2d_get_current_state_unit(0, 0, remained, x, y, runned, state, outbit))
            ' Configuring cleared the points added before it; the eight added after it wait, the first is current.
            Assert.Equal(8, remained)
            Assert.Equal(0, runned)
            Assert.Equal(0.0, x)
            Assert.Equal(1000.0, y)
            Assert.Equal(CUShort(1), state)
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ForceOutput_SwitchesTheComparatorOutputOn()
        Dim form = Open()
        Try
            Press(form, "button1")
            LTDMC.dmc_write_outbit(0, 14, 0)
            Press(form, "button4")
            ' The configuration routes the comparator to output 14.
            Assert.Equal(CShort(1), LTDMC.dmc_read_outbit(0, 14))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Latches_CountDuringAMoveAndResetTo0()
        Dim form = Open()
        Try
            Press(form, "button7")
            Assert.True(WaitFor(Function() Shows(form, "textBox1", "0"), 2))
            RunLine(form)
            ' The simulated latch input fires at every 10000 counts: 10000 and 20000.
            Assert.True(WaitFor(Function() Shows(form, "textBox1", "2"), 2))
            Press(form, "button3")
            Assert.True(WaitFor(Function() Shows(form, "textBox1", "0"), 2))
        Finally
            form.Close()
        End Try
    End Sub

End Class
