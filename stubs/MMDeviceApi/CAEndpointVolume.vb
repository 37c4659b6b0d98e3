' Stand-in for the Windows Core Audio endpoint volume (IAudioEndpointVolume, wrapped as
' MMDeviceApi.CAEndpointVolume). Windows Core Audio can't be had here: this keeps the master volume
' and mute state for the running program, so code that saves, changes and restores them runs.
Namespace MMDeviceApi
    Public Class CAEndpointVolume
        Implements IDisposable

        ' The endpoint is one per machine: every instance sees the same values.
        Private Shared mMasterVolume As Single = 1.0F
        Private Shared mMute As Boolean = False

        ''' <summary>Master volume, 0.0 to 1.0.</summary>
        Public Property MasterVolume As Single
            Get
                Return mMasterVolume
            End Get
            Set(value As Single)
                mMasterVolume = value
            End Set
        End Property

        Public Property Mute As Boolean
            Get
                Return mMute
            End Get
            Set(value As Boolean)
                mMute = value
            End Set
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
