' Declares clsScanID with no members.
Imports Microsoft.VisualBasic

Public Class clsScanID

End Class
