Public Class BlackPawn
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' BlackPawnImage stays null until InitializeComponent loads BlackPawn.xaml.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
