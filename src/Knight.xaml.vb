Public Class BlackKnight
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' BlackKnightImage is available only after InitializeComponent has loaded the XAML.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
Public Class WhiteKnight
    Inherits System.Windows.Controls.UserControl

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
