''' <summary>
''' Callback signature taking a window handle and one integer, both by value.
''' </summary>
Public Delegate Sub CoordsCallBack(ByVal hwnd As Integer, ByVal lParam As Integer)
