''' <summary>
''' Its UserControl base is declared by the x:Class in BlackBishop.xaml.
''' </summary>
Public Class BlackBishop

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

End Class
Public Class WhiteBishop

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

End Class
