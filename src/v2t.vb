''' <summary>
''' The voltage-to-temperature table of the thermistor inputs, read by Form1.Volt2Temp.
''' </summary>
Module v2t
    Public Structure VoltTemp
        Public volt As Double
        Public temp As Double
    End Structure

    ''' <summary>
    ''' Volts falling and temperatures rising by 1 degree C from one entry to the next.
    ''' </summary>
    Public v2tMap As New List(Of VoltTemp)

    ' No file names the sensor, so the table is computed for a common one: an NTC thermistor of
    ' 10 kOhm at 25 degrees C with B = 3435 K, on the low side of a divider with 10 kOhm from a
    ' 3.3 V reference, from -40 to 125 degrees C.
    Const RefVolt As Double = 3.3
    Const FixedOhm As Double = 10000
    Const NtcOhmAt25 As Double = 10000
    Const NtcB As Double = 3435

    Public Sub init()
        v2tMap.Clear()
        For temp As Integer = -40 To 125
            Dim ntcOhm As Double = NtcOhmAt25 * Math.Exp(NtcB * (1 / (temp + 273.15) - 1 / 298.15))
            v2tMap.Add(New VoltTemp With {.volt = RefVolt * ntcOhm / (ntcOhm + FixedOhm), .temp = temp})
        Next
    End Sub

    ''' <summary>
    ''' Turns a 10-bit ADC count of the divider into degrees C.
    ''' </summary>
    Public Function raw2Temp(raw As Integer) As Double
        Return Form1.Volt2Temp(raw * RefVolt / 1023)
    End Function
End Module
