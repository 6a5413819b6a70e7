''' <summary>
''' Declares callback signatures: tree and panel callbacks taking a handle plus two IntPtr
''' parameters, channel event notifications with optional event data, and a callback taking a buffer
''' value.
''' </summary>
Public Delegate Sub DirTreeSetTreeCallBack_Delegate(ByVal itree As IntPtr, ByVal WParam As IntPtr, ByVal lParam As IntPtr)
Public Delegate Function FilesPanelCallBack(ByVal ipan As IntPtr, ByVal WParam As IntPtr, ByVal lParam As IntPtr) As Integer
Public Delegate Sub EventCallBack(ByVal ChannelNo As Int32, ByVal EventNumber As Int32)
Public Delegate Sub EventCallBackEx(ByVal ChannelNo As Int32, ByVal EventNumber As Int32, ByVal EventData As IntPtr)
Public Delegate Function LinkDialogCallBack(ByVal BufferPtr As Int32) As Int32
