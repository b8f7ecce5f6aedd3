''' <summary>
''' Contract for an RFID reader that, once opened, reports tags found, added, updated and removed,
''' tracks a best tag, and exposes a tag timeout and a threshold that raise change events.
''' </summary>
Public Interface IRfidReader
 Event DeviceDisconnected(sender As Object, e As EventArgs)
 Event TagFound(sender As Object, e As TagEventArgs)
 Event TagAdded(sender As Object, e As TagEventArgs)
 Event TagUpdated(sender As Object, e As TagEventArgs)
 Event TagRemoved(sender As Object, e As TagEventArgs)
 Event BestTagUpdated(sender As Object, e As TagEventArgs)
 Event ThresholdUpdated(sender As Object, e As EventArgs)

 Property TagTimeout As Integer
 ReadOnly Property BestTag As Tag
 Property Threshold As Integer

 Sub Open()
 Sub Close()
End Interface
