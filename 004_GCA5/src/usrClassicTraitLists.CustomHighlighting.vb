Imports System.Xml.XPath
Imports System.Drawing.Printing
Imports GCA5.GURPSCharacter
Imports System.Linq
Imports GCA5.Utilities


Partial Public Class usrClassicTraitLists
    Inherits System.Windows.Forms.UserControl

#Region "Custom Highlighting Menu items"

#End Region 'Custom Highlighting items

End Class
