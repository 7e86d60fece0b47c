'設定（プリンター）
Public Class FrmSK5020_設定
    Inherits Form
End Class
