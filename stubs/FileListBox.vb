' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.FileListBox (the VB6 compatibility library
' is not to be had on this machine). The program declares the field File1 and calls no member of
' its own, so a plain list box serves.
Namespace Global.Microsoft.VisualBasic.Compatibility.VB6

    Public Class FileListBox
        Inherits ListBox
    End Class

End Namespace
