''' <summary>
''' Runs Main with a timer that records and closes each message box, then checks what Main showed
''' and, through a new driver session, the settings it left on the shared supply. The failure test
''' points N57XX_RESOURCE elsewhere, so Initialize throws, and it restores the variable afterwards.
''' </summary>
Public Class Module1Tests
    Private ReadOnly Shown As New List(Of String)

    ' Runs Main, recording and closing each message box that it shows.
    Private Sub RunMain()
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                ' The forms are copied to a list first because closing a form removes it from
                ' Application.OpenForms during the loop.
                For Each box As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form))
                    Shown.Add(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                    box.Close()
                Next
            End Sub
        timer.Start()
        Module1.Main()
        timer.Stop()
    End Sub

    <Fact>
    Sub MainConfiguresTheOutputAndShowsItsVoltage()
        RunMain()
        Assert.Equal({"You have connected to Simulated N57xx 1.0", "Voltage Measurement = 3"}, Shown)
        ' This session sees Main's settings because Output always returns the shared Supply, and
        ' Reset is False.
        Dim supply As New AgilentN57xx
        supply.Initialize("GPIB0::5::INSTR", True, False, "")
        Assert.Equal({3.0, 10.0, 1.5}, {supply.Output.VoltageLevel, supply.Output.Protection.OVPLimit, supply.Output.CurrentLimit})
        Assert.Equal(AgilentN57xxCurrentLimitBehaviorEnum.AgilentN57xxCurrentLimitBehaviorTrip, supply.Output.Protection.CurrentLimitBehavior)
        Assert.True(supply.Output.Enabled)
    End Sub

    <Fact>
    Sub MainShowsOnlyTheFailureWhenNoSupplyAnswers()
        Dim resource = Environment.GetEnvironmentVariable("N57XX_RESOURCE")
        ' With this value, Initialize rejects GPIB0::5::INSTR, the resource the expected message
        ' names.
        Environment.SetEnvironmentVariable("N57XX_RESOURCE", "GPIB0::6::INSTR")
        Try
            RunMain()
        Finally
            ' Restoring the saved value, or Nothing if it was unset, keeps other tests on the
            ' default resource.
            Environment.SetEnvironmentVariable("N57XX_RESOURCE", resource)
        End Try
        Assert.Equal({"No supply answers at GPIB0::5::INSTR"}, Shown)
    End Sub
End Class
