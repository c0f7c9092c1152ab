' Stand-in for DevExpress.XtraEditors (commercial, not served), written from the calls that
' 001_CALNELIAControls makes: the mask settings of an editor.

Namespace DevExpress.XtraEditors.Mask
Public Enum MaskType
    None
    ''' <summary>Only a number is typed: digits, one decimal point and a leading minus sign.</summary>
    Numeric
End Enum

Public Class MaskProperties
    Public Property MaskType As MaskType = MaskType.None
    Public Property EditMask As String = ""
End Class
End Namespace
