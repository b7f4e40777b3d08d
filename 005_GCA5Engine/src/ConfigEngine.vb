Option Compare Text
Option Explicit On
Imports Utilities
Imports UUSubs
Partial Public Class ConfigEngine


#Region "Interpreting of special symbols"
#End Region

End Class
