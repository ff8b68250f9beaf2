Imports AgilentN57xxLib

Module Module1

    ''' <summary>
    ''' Reset runs before any setting, so the configuration below is applied over the supply's reset
    ''' state. Voltage, over-voltage protection, trip behaviour and current limit are all set before
    ''' the output is enabled, so they are in effect when it turns on.
    ''' </summary>
    Sub Main()
        Dim myN57xx As AgilentN57xxLib.AgilentN57xx = Nothing
        Try
            ' Show how to connect to the power supply.

            ' Create the power supply object.
            myN57xx = New AgilentN57xxLib.AgilentN57xx

            ' Initialize the power supply.
            myN57xx.Initialize("GPIB0::5::INSTR", True, True, "")

            ' Reset the power supply.
            myN57xx.Utility.Reset()

            ' Read some identity information about the power supply.
            Dim manufacturer As String = myN57xx.Identity.InstrumentManufacturer
            Dim model As String = myN57xx.Identity.InstrumentModel
            Dim revision As String = myN57xx.Identity.InstrumentFirmwareRevision

            ' Show the identity information.
            MsgBox("You have connected to " & manufacturer & " " & model & " " & revision)


            ' Show how to configure and use the output.

            ' Set the voltage level of the output to 3.0 Volts.
            myN57xx.Output.VoltageLevel = 3.0

            ' Set the over voltage protection to 10.0 Volts.
            myN57xx.Output.Protection.OVPLimit = 10.0

            ' Set the output to turn off if an over current limit error occurs.
            myN57xx.Output.Protection.CurrentLimitBehavior = AgilentN57xxCurrentLimitBehaviorEnum.AgilentN57xxCurrentLimitBehaviorTrip

            ' Set the current limit to 1.5 Amps.
            myN57xx.Output.CurrentLimit = 1.5

            ' Enable the output.
            myN57xx.Output.Enabled = True

            ' Wait for 1 second.
            System.Threading.Thread.Sleep(1000)

            ' Measure the voltage of the output.
            Dim voltageMeasurement As Double = myN57xx.Output.Measure(AgilentN57xxMeasureTypeEnum.AgilentN57xxMeasureVoltage)

            ' Show the value of the voltage measurement.
            MsgBox("Voltage Measurement = " & voltageMeasurement)

        Catch ex As System.Exception
            ' Only the message is shown and nothing is rethrown, so Main returns normally after
            ' any failure.
            MsgBox(ex.Message)
        Finally
            ' Close the power supply.
            If myN57xx IsNot Nothing Then myN57xx.Close()
        End Try
    End Sub

End Module
