''' <summary>
''' The designer named by FLSymbolControl's Designer attribute.
''' </summary>
Public Class ThisControlDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner
End Class
