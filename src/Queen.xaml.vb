Public Class BlackQueen
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Loads BlackQueen.xaml, creating the named BlackQueenImage element.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
