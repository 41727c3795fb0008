Imports System.Windows.Controls

Partial Public Class WhitePawn
    Inherits UserControl

    ''' <summary>
    ''' WhitePawnImage stays Nothing until InitializeComponent loads the XAML, so set it only
    ''' afterwards.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
