' Stand-in for the phone's Microsoft.WindowsMobile.Status: the ringer is on.
Namespace Microsoft.WindowsMobile.Status

    Public Class SystemState
        Public Shared ReadOnly Property PhoneRingerOff() As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

End Namespace
