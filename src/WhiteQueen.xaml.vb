Imports System.Windows.Controls

Partial Public Class WhiteQueen
    Inherits UserControl

    ''' <summary>
    ''' WhiteQueenImage stays Nothing until InitializeComponent loads the XAML, so set it only
    ''' afterwards.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
