' Stand-in for ModuleCard, the VB declaration module of the LTDMC motion-card driver. Each function
' forwards to DMC.LTDMC, the simulated card (stubs/LTDMC), so that VB and C# programs drive the same
' simulation.

Public Module ModuleCard

    ''' <summary>
    ''' Opens the cards; returns how many there are.
    ''' </summary>
    Public Function dmc_board_init() As Short
        Return LTDMC.dmc_board_init()
    End Function

    ''' <summary>
    ''' Card count, then the type code and the id of the first card.
    ''' </summary>
    Public Function dmc_get_CardInfList(ByRef CardNum As UShort, ByRef CardTypeList As UInteger, ByRef CardIdList As UShort) As Short
        Dim types(7) As UInteger
        Dim ids(7) As UShort
        Dim result As Short = LTDMC.dmc_get_CardInfList(CardNum, types, ids)
        If result = 0 AndAlso CardNum > 0 Then
            CardTypeList = types(0)
            CardIdList = ids(0)
        End If
        Return result
    End Function

    Public Function dmc_set_position(ByVal CardNo As UShort, ByVal axis As UShort, ByVal current_position As Integer) As Short
        Return LTDMC.dmc_set_position(CardNo, axis, current_position)
    End Function

    Public Function dmc_get_position(ByVal CardNo As UShort, ByVal axis As UShort) As Integer
        Return LTDMC.dmc_get_position(CardNo, axis)
    End Function

    Public Function dmc_read_current_speed(ByVal CardNo As UShort, ByVal axis As UShort) As Double
        Return LTDMC.dmc_read_current_speed(CardNo, axis)
    End Function

    Public Function dmc_set_vector_profile_multicoor(ByVal CardNo As UShort, ByVal Crd As UShort, ByVal Min_Vel As Double, ByVal Max_Vel As Double, ByVal Tacc As Double, ByVal Tdec As Double, ByVal Stop_Vel As Double) As Short
        Return LTDMC.dmc_set_vector_profile_multicoor(CardNo, Crd, Min_Vel, Max_Vel, Tacc, Tdec, Stop_Vel)
    End Function

    Public Function dmc_line_multicoor(ByVal CardNo As UShort, ByVal Crd As UShort, ByVal AxisNum As UShort, ByVal AxisList() As UShort, ByVal DistList() As Integer, ByVal posi_mode As UShort) As Short
        Return LTDMC.dmc_line_multicoor(CardNo, Crd, AxisNum, AxisList, DistList, posi_mode)
    End Function

    Public Function dmc_stop_multicoor(ByVal CardNo As UShort, ByVal Crd As UShort, ByVal stop_mode As UShort) As Short
        Return LTDMC.dmc_stop_multicoor(CardNo, Crd, stop_mode)
    End Function

    Public Function dmc_hcmp_2d_set_enable(ByVal CardNo As UShort, ByVal hcmp As UShort, ByVal enable As UShort) As Short
        Return LTDMC.dmc_hcmp_2d_set_enable(CardNo, hcmp, enable)
    End Function

    Public Function dmc_hcmp_2d_clear_points(ByVal CardNo As UShort, ByVal hcmp As UShort) As Short
        Return LTDMC.dmc_hcmp_2d_clear_points(CardNo, hcmp)
    End Function

    Public Function dmc_hcmp_2d_set_config(ByVal CardNo As UShort, ByVal hcmp As UShort, ByVal coorId As UShort, ByVal coorChannelX As UShort, ByVal coorChannelY As UShort, ByVal picthX As UShort, ByVal distance_offset As UShort, ByVal picthY As Integer, ByVal error_compensation As UShort, ByVal distance_range As Integer, ByVal count_min As UShort, ByVal levelValue As Double, ByVal ltcEnableX As Integer, ByVal port As Integer, ByVal reserved As UShort) As Short
        Return LTDMC.dmc_hcmp_2d_set_config(CardNo, hcmp, coorId, coorChannelX, coorChannelY, picthX, distance_offset, picthY, error_compensation, distance_range, count_min, levelValue, ltcEnableX, port, reserved)
    End Function

    Public Function dmc_hcmp_2d_add_point(ByVal CardNo As UShort, ByVal hcmp As UShort, ByVal x As Integer, ByVal y As Integer) As Short
        Return LTDMC.dmc_hcmp_2d_add_point(CardNo, hcmp, x, y)
    End Function

    Public Function dmc_hcmp_2d_force_output(ByVal CardNo As UShort, ByVal hcmp As UShort, ByVal outbit As UShort) As Short
        Return LTDMC.dmc_hcmp_2d_force_output(CardNo, hcmp, outbit)
    End Function

    Public Function dmc_set_ltc_mode(ByVal CardNo As UShort, ByVal axis As UShort, ByVal ltc_logic As UShort, ByVal ltc_mode As UShort, ByVal filter As Double) As Short
        Return LTDMC.dmc_set_ltc_mode(CardNo, axis, ltc_logic, ltc_mode, filter)
    End Function

    Public Function dmc_set_latch_mode(ByVal CardNo As UShort, ByVal axis As UShort, ByVal all_enable As UShort, ByVal latch_source As UShort, ByVal triger_chunnel As UShort) As Short
        Return LTDMC.dmc_set_latch_mode(CardNo, axis, all_enable, latch_source, triger_chunnel)
    End Function

    Public Function dmc_get_latch_flag(ByVal CardNo As UShort, ByVal axis As UShort) As Short
        Return LTDMC.dmc_get_latch_flag(CardNo, axis)
    End Function

    Public Function dmc_reset_latch_flag(ByVal CardNo As UShort, ByVal axis As UShort) As Short
        Return LTDMC.dmc_reset_latch_flag(CardNo, axis)
    End Function

End Module
