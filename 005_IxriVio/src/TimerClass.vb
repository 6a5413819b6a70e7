' Raises TimerClassFired once: setting Enabled to True starts a thread that creates a threading
' Timer due at once. Its callback disposes the timer, raises the event on a pool thread with
' ReturnObj, then clears ReturnObj.
Imports System.Threading
Public Class TimerClass
    Public Event TimerClassFired(ByVal sender As TimerClass, ByVal mReturnObj As Object)
    Dim mEnabled As Boolean
    Dim mReturnObj As Object
    WriteOnly Property ReturnObj() As Object
        Set(ByVal NewVal As Object)
            mReturnObj = NewVal
        End Set
    End Property
    Property Enabled() As Boolean
        Get
            Return mEnabled
        End Get
        Set(ByVal NewVal As Boolean)
            mEnabled = NewVal
            If mEnabled Then
                Dim mThread As New Thread(New ThreadStart(AddressOf Me.ThreadStart))
                mThread.Start()
            End If
        End Set
    End Property
    Private myTimer As System.Threading.Timer

    Public Sub ThreadStart()
        Dim holder(0) As System.Threading.Timer
        ' The one-element array passes the timer to its own callback. It is created with Infinite
        ' so it cannot fire before holder is filled.
        holder(0) = New System.Threading.Timer(AddressOf Me.TimerCB, holder, Timeout.Infinite, Timeout.Infinite)
        myTimer = holder(0)
        holder(0).Change(0, 1000)
    End Sub
    Public Sub TimerCB(ByVal state As Object)
        DirectCast(state, System.Threading.Timer())(0).Dispose()
        RaiseEvent TimerClassFired(Me, mReturnObj)
        mReturnObj = Nothing
    End Sub
End Class
