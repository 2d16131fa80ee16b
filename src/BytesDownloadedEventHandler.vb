''' <summary>
''' Callback signature taking one ByteArgs argument and returning nothing.
''' </summary>
Public Delegate Sub BytesDownloadedEventHandler(e As ByteArgs)
