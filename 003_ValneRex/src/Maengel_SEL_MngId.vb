''' <summary>
''' Matches the System.EventHandler signature, taking sender and plain EventArgs.
''' </summary>
Public Delegate Sub Maengel_SEL_MNGid_EventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
