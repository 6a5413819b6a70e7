' Takes event callbacks that carry a channel, an event number and an integer data value, and logs
' each one. Each event is wrapped in an FL_Event_Item, which may copy the data the value points at
' into unmanaged memory it allocates. Items pass through FL_EventQ, and the first active call
' drains it, freeing each item's copy as it is dequeued.
Imports PictureDBLibrary
Imports System.Runtime.InteropServices

Public Class FL_EventClass
    Dim FL_EventQ As Queue

    Sub New()
        FL_EventQ = New Queue
    End Sub

    Public Sub FL_EventCallBack(ByVal ChannelNo As Integer, ByVal EventNumber As Integer, ByVal EventData As Integer)
        Try
            DebugOutput("Event: Channel = " & ChannelNo & ", EventNo = " & EventNumber & ", Data = " & EventData)
            Dim NewEvent As New FL_Event_Item(ChannelNo, EventNumber, EventData)

            ' A non-empty queue means an earlier call is still inside its drain loop, so this item
            ' is only queued and that loop dequeues and frees it.
            If Me.FL_EventQ.Count > 0 Then
                Me.FL_EventQ.Enqueue(NewEvent)
            Else
                Me.FL_EventQ.Enqueue(NewEvent)
                While Me.FL_EventQ.Count <> 0
                    NewEvent = Me.FL_EventQ.Peek()
                    Me.FL_EventQ.Dequeue()
                    ' A zero pointer means the constructor allocated nothing, so there is nothing
                    ' to free.
                    If NewEvent.DataPtr <> IntPtr.Zero Then Marshal.FreeHGlobal(NewEvent.DataPtr)

                End While
            End If
        Catch ex As Exception
            HandleError(True, ex, , "FL_EventCallBack")

        End Try

    End Sub

    Private Class FL_Event_Item

        Private mChannel As Integer
        Private mEventNo As Integer
        Private mDataPtr As IntPtr = Nothing
        Public ReadOnly Property Channel() As Integer
            Get
                Return Me.mChannel
            End Get
        End Property
        Public ReadOnly Property EventNo() As Integer
            Get
                Return Me.mEventNo
            End Get
        End Property
        Public ReadOnly Property DataPtr() As IntPtr
            Get
                Return Me.mDataPtr
            End Get
        End Property

        ''' <summary>
        ''' Data is treated as an address, and the Int32 values there are copied into memory this
        ''' item holds until the callback frees it.
        ''' </summary>
        Public Sub New(ByVal ChannelNum As Integer, ByVal EventNum As Integer, ByVal Data As Integer)
            Me.mChannel = ChannelNum
            Me.mEventNo = EventNum
            Select Case EventNum

                Case EventTypeConstants.EVENT_IMAGE_READY, EventTypeConstants.EVENT_NEW_IMAGE_READY
                    ' With a zero address nothing is read or allocated, and DataPtr stays
                    ' IntPtr.Zero.
                    If Data = 0 Then Exit Sub
                    Me.mDataPtr = Marshal.AllocHGlobal(4)
                    Marshal.WriteInt32(Me.mDataPtr, 0, Marshal.ReadInt32(New IntPtr(Data)))

                Case EventTypeConstants.EVENT_IMAGE_PTR_READY
                    If Data = 0 Then Exit Sub
                    ' For Data = A, the Int32 values at A, A+4 and A+8 land at offsets 0, 4 and 8
                    ' of this 12-byte block.
                    Me.mDataPtr = Marshal.AllocHGlobal(12)
                    Marshal.WriteInt32(Me.mDataPtr, 0, Marshal.ReadInt32(New IntPtr(Data)))         'write pointer to image
                    Marshal.WriteInt32(Me.mDataPtr, 4, Marshal.ReadInt32(New IntPtr(Data + 4)))     'write Image buffer size
                    Marshal.WriteInt32(Me.mDataPtr, 8, Marshal.ReadInt32(New IntPtr(Data + 8)))     'write Unique ID

                ' These events, like any event number not listed, keep DataPtr zero.
                Case EventTypeConstants.EVENT_FULLSIZE_IMAGE_READY, EventTypeConstants.EVENT_BUF_UPDATE_READY

            End Select
        End Sub

    End Class

End Class
