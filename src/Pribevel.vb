' Platform helpers that the modules call as Pribevel.X (TransferFunctions imports the namespace).
Namespace Global.Pribevel

    Friend Module Pribevel_Platform

        Friend ReadOnly OperatingSystemIsWindows As Boolean = (Environment.OSVersion.Platform = PlatformID.Win32NT)

        ''' <summary>
        ''' The code writes paths with "\". Off Windows the separators become "/". A non-empty
        ''' NewExtension replaces the extension of the name.
        ''' </summary>
        Friend Function PlatformAdjustedFileName(ByVal FileName As String, ByVal NewExtension As String) As String
            If Not OperatingSystemIsWindows Then FileName = FileName.Replace("\", "/").Replace("//", "/")
            If NewExtension <> "" Then FileName = IO.Path.ChangeExtension(FileName, NewExtension)
            Return FileName
        End Function

        ''' <summary>
        ''' Moves Value towards NewValue by 1/Speed of the distance. The step grows with the square
        ''' of the relative distance, so a large jump (such as the first reading) is followed at
        ''' once while small variations are smoothed.
        ''' </summary>
        Friend Sub SmoothValue_Pow_Adaptive(ByRef Value As Double, ByVal NewValue As Double, ByVal Speed As Double)
            Dim d As Double = NewValue - Value
            Dim rel As Double = Math.Abs(d) / Math.Max(Math.Abs(Value), 1)
            Value += d * Math.Min(1, (1 + rel * rel) / Speed)
        End Sub

        ' On Windows the system timer runs at 1 ms while the fast thread works, so that its
        ' Thread.Sleep(1) lasts about 1 ms. Elsewhere the scheduler is already that precise.
        Private Declare Function timeBeginPeriod Lib "winmm.dll" (ByVal uPeriod As Integer) As Integer
        Private Declare Function timeEndPeriod Lib "winmm.dll" (ByVal uPeriod As Integer) As Integer

        Friend Sub SchedulerMaxPrecision()
            If OperatingSystemIsWindows Then timeBeginPeriod(1)
        End Sub

        Friend Sub SchedulerDefaultPrecision()
            If OperatingSystemIsWindows Then timeEndPeriod(1)
        End Sub

    End Module

End Namespace
