' Stand-in for the N57xx supply's driver and for the supply: one simulated supply, whose settings
' outlive a driver session. It answers at N57XX_RESOURCE, else at GPIB0::5::INSTR.
Public Enum AgilentN57xxCurrentLimitBehaviorEnum
    AgilentN57xxCurrentLimitBehaviorRegulate
    AgilentN57xxCurrentLimitBehaviorTrip
End Enum

Public Enum AgilentN57xxMeasureTypeEnum
    AgilentN57xxMeasureVoltage
End Enum

Public Class AgilentN57xx
    Public ReadOnly Identity As New Identity
    Public ReadOnly Utility As New Utility

    Public ReadOnly Property Output As Output
        Get
            Return Output.Supply
        End Get
    End Property

    Public Sub Initialize(ResourceName As String, IdQuery As Boolean, Reset As Boolean, OptionString As String)
        If ResourceName <> If(Environment.GetEnvironmentVariable("N57XX_RESOURCE"), "GPIB0::5::INSTR") Then
            Throw New InvalidOperationException("No supply answers at " & ResourceName)
        End If
        If Reset Then Utility.Reset()
    End Sub

    Public Sub Close()
    End Sub
End Class

Public Class Utility
    ' The reset state is a new Output's: off, 0 V, limits cleared, regulate.
    Public Sub Reset()
        Output.Supply = New Output
    End Sub
End Class

Public Class Identity
    Public ReadOnly InstrumentManufacturer As String = "Simulated"
    Public ReadOnly InstrumentModel As String = "N57xx"
    Public ReadOnly InstrumentFirmwareRevision As String = "1.0"
End Class

Public Class Output
    Friend Shared Supply As New Output
    Public VoltageLevel, CurrentLimit As Double
    Public Enabled As Boolean
    Public ReadOnly Protection As New Protection

    Public Function Measure(MeasurementType As AgilentN57xxMeasureTypeEnum) As Double
        Return If(Enabled, VoltageLevel, 0)
    End Function
End Class

Public Class Protection
    Public OVPLimit As Double
    Public CurrentLimitBehavior As AgilentN57xxCurrentLimitBehaviorEnum
End Class
