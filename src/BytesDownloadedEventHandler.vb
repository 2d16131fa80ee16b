''' <summary>
''' Callback signature taking one ByteArgs argument and returning nothing.
''' </summary>
Public Delegate Sub BytesDownloadedEventHandler(e As ByteArgs)

''' <summary>
''' Argument of BytesDownloadedEventHandler; nothing raises the event, so it carries no data.
''' </summary>
Public Class ByteArgs
    Inherits EventArgs
End Class
