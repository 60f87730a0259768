' Stand-in for the phone's G-sensor library (Sensors). The reading comes from the environment
' variable GSENSOR, "x y z" in m/s², read at each call; unset, the phone lies flat (0 0 -9.8).
Imports System.Globalization

Namespace Sensors

    Public Interface IGSensor
        Function GetGVector() As GVector
    End Interface

    Public Class GVector
        Public X, Y, Z As Double

        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.CurrentCulture, "X={0} Y={1} Z={2}", X, Y, Z)
        End Function
    End Class

    Public Class GSensorFactory
        Public Shared Function CreateGSensor() As IGSensor
            Return New EnvironmentGSensor()
        End Function
    End Class

    Friend Class EnvironmentGSensor
        Implements IGSensor

        Public Function GetGVector() As GVector Implements IGSensor.GetGVector
            Dim reading As String = Environment.GetEnvironmentVariable("GSENSOR")
            If String.IsNullOrEmpty(reading) Then reading = "0 0 -9.8"
            Dim parts() As String = reading.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim g As New GVector()
            g.X = Double.Parse(parts(0), CultureInfo.InvariantCulture)
            g.Y = Double.Parse(parts(1), CultureInfo.InvariantCulture)
            g.Z = Double.Parse(parts(2), CultureInfo.InvariantCulture)
            Return g
        End Function
    End Class

End Namespace
