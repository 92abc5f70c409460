Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents ShapeContainer4 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape9 As Microsoft.VisualBasic.PowerPacks.LineShape
End Class
