''' <summary>
''' Checks Form1's conversions of raw counts into volts, current and degrees, each test making its
''' own form except the one that calls the shared Volt2Temp directly.
''' </summary>
Public Class ConversionTests
    <Fact>
    Public Sub RawCountsAreConvertedToVoltsAndCurrent()
        Using form As New Form1()
            Assert.Equal(2.688, form.RawToV(1000), 3)
            Assert.Equal(4.916, form.RawToC(1000), 3)
        End Using
    End Sub

    <Fact>
    Public Sub CurrentBelowZeroIsClampedToMinusOne()
        Using form As New Form1()
            Assert.Equal(-1, form.RawToC(0))
        End Using
    End Sub

    <Fact>
    Public Sub ThermistorCountsTurnIntoDegreesThatFallAsTheCountRises()
        Using form As New Form1()
            ' 512 counts give 512 * 3.3 / 1023, about 1.65 V, which is half the reference; there
            ' the NTC equals the 10 kOhm fixed resistor, and that happens at 25 degrees C.
            Assert.InRange(v2t.raw2Temp(512), 24.5, 25.5)
            Assert.True(v2t.raw2Temp(600) < v2t.raw2Temp(512))
        End Using
    End Sub

    <Fact>
    Public Sub ZeroVoltsGivesZeroDegrees()
        Assert.Equal(0, Form1.Volt2Temp(0))
    End Sub
End Class
