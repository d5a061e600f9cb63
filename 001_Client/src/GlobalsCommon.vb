Option Strict On
Option Explicit On
Imports LogServices.Common
Public Module GlobalsCommon

    'Update change /Release adjust MM.m.r    M = version Major [3 digits] - m = version minor [2 digits] - r = data release (related to PLC! [2 digits]
    ' ***  ATTENTION : Update also the AssemblyInfo.vb file (last number = Nr. of build!!!  ****

    Public AppPath As String = "."
    Public ImagesPath As String = ".\Images"
    Public RecipePath As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\PC Link\Recipes"

    Public DealerMasterPassword As String = ""
    Public Dongle_Name As String = ""

    Public UserPassw() As String = New String(3) {}

    Public PlcVersionNr As Integer = 0
    Public ApplicationBaseColor As Color = Color.FromArgb(244, 244, 244)

    Public Axis_Y_Min_a As Integer = 0
    Public Axis_Y_Max_a As Integer = 100
    Public Axis_Y_Tick_Interval As Integer = 10

    Public Axis_X_Tick As Integer = 5 'minutes
    Public Anti_Alias As Boolean = True
    Public TrendRefreshRate As Integer = 1000 'ms

    Public Const MarginEdge As Integer = 10
    Public Const EnableTrendcursor As Boolean = True
    Public RecipeDuration As Integer = 20 'minutes, default when new recipe is created
    Public NrOfHours_Default As Double

    Public ModeFahrenheit As Boolean

    Public BuzzerDuration As Integer
    Public Device_ID_Foreground As Integer
    Public RecipePlaying As Boolean
    Public ExceededTimerinterrupts As Integer
    Public RoastingHrs1 As Single


    Public Enum tRoasterCommands
        None = 0
        Intake_Open = 1
        Intake_Close = 2
        Flavouring_Start = 3
        Flavouring_Stop = 4
        Discharge_Open = 5
        Discharge_Close = 6
        Stirrer_Start = 7
        CoolingFan_Start = 8
        Stirrer_Stop = 9
        CoolingFan_Stop = 10
        Override_Setpoint_Air = 20
        Override_Setpoint_Power = 21
        Override_Setpoint_Drumspeed = 22
        Override_Setpoint_ExhaustFan = 23
    End Enum

    Public Function RoasterCommands_Description(ByVal RoasterCommand As tRoasterCommands) As String
        RoasterCommands_Description = "??"

        Select Case RoasterCommand
            Case tRoasterCommands.None
                RoasterCommands_Description = "None/ nothing"

            Case tRoasterCommands.Intake_Open
                RoasterCommands_Description = "Intake OPEN"

            Case tRoasterCommands.Intake_Close
                RoasterCommands_Description = "Intake CLOSE"

            Case tRoasterCommands.Flavouring_Start
                RoasterCommands_Description = "Flavouring START"

            Case tRoasterCommands.Flavouring_Stop
                RoasterCommands_Description = "Flavouring STOP"

            Case tRoasterCommands.Discharge_Open
                RoasterCommands_Description = "Discharge OPEN"

            Case tRoasterCommands.Discharge_Close
                RoasterCommands_Description = "Discharge CLOSE"

            Case tRoasterCommands.Stirrer_Start
                RoasterCommands_Description = "Stirrer START"

            Case tRoasterCommands.Stirrer_Stop
                RoasterCommands_Description = "Stirrer STOP"

            Case tRoasterCommands.CoolingFan_Start
                RoasterCommands_Description = "Cooling fan START"

            Case tRoasterCommands.CoolingFan_Stop
                RoasterCommands_Description = "Cooling fan STOP"

            Case tRoasterCommands.Override_Setpoint_Air
                RoasterCommands_Description = "Setpoint T-Air"

            Case tRoasterCommands.Override_Setpoint_Power
                RoasterCommands_Description = "Setpoint Power"

            Case tRoasterCommands.Override_Setpoint_Drumspeed
                RoasterCommands_Description = "Setpoint Drumspeed"

            Case tRoasterCommands.Override_Setpoint_ExhaustFan
                RoasterCommands_Description = "Setpoint Airflow"

        End Select

    End Function

    Public UseSingleQueryAlgorithm As Boolean = True        'Use caching of the DB data to reduce SQL processor load and speed up the refresh of the trend

    Public DbConnect1 As SQLite.SQLiteConnection
    Public DbCommand1 As SQLite.SQLiteCommand
    Public DbReader1 As SQLite.SQLiteDataReader
    Public DbConnectionOpen As Boolean
    Public RunMode As Boolean

    Public ServerApp As String
    Public ClientAppDelay As Integer
    Public KeyboardApp As String
    Public UserLogoff As Integer
    Public UserSkipLogin As Boolean         'Used only for debugging


    Public MainForm As frmMain

    <CLSCompliant(False)>
    Public RealtimeClient As New LogServices.RealtimeData.clsRealtimeClient
    Public RealtimeServer As String 'IP-address of Realtime client
    Public RealtimeServerPort As Integer 'Realtime client port

    Public LastExceptionDetails As String = ""

    Public Function Value_C_or_F(ByVal T_as_Celsius As Single, Optional ByVal IncludeUnits As Boolean = True, Optional ByVal IgnoreOffset As Boolean = False) As String
        Dim T As Single


        If ModeFahrenheit Then
            T = C_to_F(T_as_Celsius)
            If IgnoreOffset Then T -= 32
            Value_C_or_F = T.ToString("F0")
            If IncludeUnits Then Value_C_or_F = Value_C_or_F & "°F"

        Else
            Value_C_or_F = T_as_Celsius.ToString("F0")
            If IncludeUnits Then Value_C_or_F = Value_C_or_F & "°C"

        End If

    End Function

    Public Function Units_C_or_F() As String

        If ModeFahrenheit Then
            Units_C_or_F = "°F"

        Else
            Units_C_or_F = "°C"

        End If

    End Function


    Public Function C_to_F(ByVal Celsius As Single) As Single
        C_to_F = CSng(Celsius * 1.8 + 32)

    End Function

    Public Function F_to_C(ByVal Fahrenheit As Single) As Single
        F_to_C = CSng((Fahrenheit - 32) / 1.8)

    End Function


    Public Enum PowerResolution
        tStepSize_10_Perc = 1
        tStepSize_33_Perc = 2
        tStepSize_1_Perc = 3
    End Enum

    Public Enum ZoneId
        None = 1
        R = 2
        A = 3
        B = 4
        C = 5
        D = 6
        E = 7
        F = 8
        G = 9
        H = 10
        I = 11
        J = 12
    End Enum

    Public ThreeStageBurner As Boolean

    Public Function PwrResolution_By_Version() As PowerResolution
        If ThreeStageBurner Then
            PwrResolution_By_Version = PowerResolution.tStepSize_33_Perc        'HOG1-100 equipped with 3-stage burner
        ElseIf PlcVersionNr >= 540 Then
            'PRF 8.0.3622 V1.07 - Change in added functionality for PLC V5.40 : introduced power resolution of 1% for HOG2 and HOG1+ and higher.
            PwrResolution_By_Version = PowerResolution.tStepSize_1_Perc         'HOG1Plus/ HOG2
        Else
            PwrResolution_By_Version = PowerResolution.tStepSize_10_Perc        'HOG1
        End If
    End Function

    <CLSCompliant(False)>
    Public RoasterModel_ID As tRoasterModel

    Public Recipe_SP_Temperature As Boolean
    Public Recipe_SP_FanSpeed_or_DrumPressure As Boolean
    Public Recipe_SP_DrumSpeed As Boolean
    Public Recipe_SP_Power As Boolean
    Public Recipe_SP_IntakeValve As Boolean
    Public Recipe_SP_DischargeValve As Boolean
    Public Recipe_SP_Flavouring As Boolean
    Public Recipe_SP_Stirrer As Boolean
    Public Recipe_SP_CoolingFan As Boolean


    Public Function MaxPwr_By_Version() As Integer
        If PlcVersionNr >= 540 Then
            MaxPwr_By_Version = 101 '100%
        Else
            MaxPwr_By_Version = 11 ' "100%"
        End If
    End Function


    Public Function Show_RateOfRise_By_Version() As Boolean
        If PlcVersionNr >= 531 Then
            Show_RateOfRise_By_Version = True
        Else
            Show_RateOfRise_By_Version = False
        End If
    End Function

    Public Function TranslatePower(ByVal ActualValue As Integer, ByVal PwrCntr_Res As PowerResolution, Optional ByVal IncludeUnits As Boolean = True) As String
        Dim PwrUnits As String = ""
        Dim Power_as_index As Integer
        Dim Setpoint_Pwr As Integer

        If IncludeUnits Then
            PwrUnits = "%"
        End If


        Select Case PwrCntr_Res
            Case GlobalsCommon.PowerResolution.tStepSize_1_Perc
                Select Case ActualValue
                    Case 0
                        Return "Auto"
                    Case 1
                        Return "Off"
                    Case 2 To 101
                        Setpoint_Pwr = ActualValue - 1
                        Return Setpoint_Pwr.ToString & PwrUnits
                    Case Else
                        Return "?"
                End Select

            Case GlobalsCommon.PowerResolution.tStepSize_33_Perc
                Select Case ActualValue
                    Case 0
                        Return "Auto"
                    Case 1
                        Return "Off"
                    Case 4
                        Return "33" & PwrUnits
                    Case 7
                        Return "66" & PwrUnits
                    Case 11
                        Return "100" & PwrUnits
                    Case Else
                        Return "?"
                End Select


            Case GlobalsCommon.PowerResolution.tStepSize_10_Perc
                Select Case ActualValue
                    Case 0 'Auto
                        Return "Auto"
                    Case 1 'Off
                        Return "Off"
                    Case 2
                        Return "10" & PwrUnits
                    Case 3
                        Return "20" & PwrUnits
                    Case 4
                        Return "30" & PwrUnits
                    Case 5
                        Return "40" & PwrUnits
                    Case 6
                        Return "50" & PwrUnits
                    Case 7
                        Return "60" & PwrUnits
                    Case 8
                        Return "70" & PwrUnits
                    Case 9
                        Return "80" & PwrUnits
                    Case 10
                        Return "90" & PwrUnits
                    Case 11
                        Return "100" & PwrUnits
                    Case Else
                        Return "?"
                End Select

            Case Else
                Return "Unkn. PwrRes"

        End Select


    End Function

    Public Function TranslateFan(ByVal ActualValue As Integer, Optional ByVal IncludeUnits As Boolean = True) As String
        Dim PwrUnits As String = ""

        If IncludeUnits Then
            PwrUnits = "%"
        End If
        Select Case ActualValue
            Case 0
                Return "Auto"
            Case 1 To 100
                Return ActualValue.ToString & PwrUnits
            Case Else
                Return "?"
        End Select

    End Function

    Public ShowDischargeControls As Boolean
    Public ShowIntakeControls As Boolean

    Public AutohideButtonRecipeEditor As Boolean

    Public T_Max_Setp As Integer

    Public NoRefresh_Trend As Boolean
    Public NoRefresh_Recipe As Boolean

    Public Function IsSomething(ByVal Var As Object) As Boolean
        IsSomething = Not IsNothing(Var)

    End Function

    ''' <summary>The names of the recipes with this extension in RecipePath, for a recipe list.</summary>
    Public Function RecipeNames(ByVal Extension As String) As Object()
        Return IO.Directory.GetFiles(RecipePath, "*" & Extension).Select(Function(F) CObj(IO.Path.GetFileNameWithoutExtension(F))).ToArray
    End Function
End Module
