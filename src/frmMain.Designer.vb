Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Public WithEvents fraInstrumentID As System.Windows.Forms.GroupBox
    Public WithEvents Image2 As System.Windows.Forms.PictureBox

End Class
