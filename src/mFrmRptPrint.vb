'帳票（表示、即印字、ＰＤＦ）
Public Class mFrmRptPrint
    Inherits Form
End Class
