' Hooks the application's network-availability event to an empty handler, so a change in network
' state does nothing.
Namespace My
    Partial Friend Class MyApplication

        Private Sub MyApplication_NetworkAvailabilityChanged(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.Devices.NetworkAvailableEventArgs) Handles Me.NetworkAvailabilityChanged
        End Sub

    End Class
End Namespace
