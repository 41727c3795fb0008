''' <summary>
''' Markup comes from BlackCastle.xaml through its x:Class attribute.
''' </summary>
Public Class BlackCastle
    Inherits System.Windows.Controls.UserControl

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
Public Class WhiteCastle
    Inherits System.Windows.Controls.UserControl

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
