' Stand-in for the phone's Microsoft.WindowsCE.Forms: the screen orientation setting.
' Turning the screen between portrait and landscape swaps the width and height of every
' open form's client area (on the phone, the form itself), so that each form's Resize handler
' lays it out again.
Namespace Microsoft.WindowsCE.Forms

    Public Enum ScreenOrientation
        Angle0 = 0
        Angle90 = 1
        Angle180 = 2
        Angle270 = 3
    End Enum

    Public Class SystemSettings
        Private Shared angle As ScreenOrientation = ScreenOrientation.Angle0

        Public Shared Property ScreenOrientation() As ScreenOrientation
            Get
                Return angle
            End Get
            Set(ByVal value As ScreenOrientation)
                Dim turned As Boolean = IsLandscape(angle) <> IsLandscape(value)
                angle = value
                If turned Then
                    For Each f As Form In Application.OpenForms
                        f.ClientSize = New Size(f.ClientSize.Height, f.ClientSize.Width)
                    Next
                End If
            End Set
        End Property

        Private Shared Function IsLandscape(ByVal a As ScreenOrientation) As Boolean
            Return a = ScreenOrientation.Angle90 Or a = ScreenOrientation.Angle270
        End Function
    End Class

End Namespace
