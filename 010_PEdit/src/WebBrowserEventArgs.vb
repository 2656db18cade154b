''' <summary>
''' Signature for handlers that receive a sender and WebBrowserEventArgs.
''' </summary>
Public Delegate Sub WebBrowserEventHandler(ByVal sender As Object, ByVal e As WebBrowserEventArgs)
