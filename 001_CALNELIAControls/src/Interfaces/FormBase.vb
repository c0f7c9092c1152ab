Namespace CALNELIA.Interfaces
''' <summary>
''' The base of the property dialogs.
''' </summary>
Public Class FormBase
    Inherits System.Windows.Forms.Form

End Class
End Namespace
