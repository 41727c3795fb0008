Public Class BlackKing
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Starts False for each new king instance.
    ''' </summary>
    Private castled As Boolean

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Read by the game when it checks castling moves.
    ''' </summary>
    Public Property HasCastled() As Boolean
        Get
            Return castled
        End Get
        Set(ByVal value As Boolean)
            castled = value
        End Set
    End Property

End Class
Public Class WhiteKing
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Each king object keeps its own flag.
    ''' </summary>
    Private castled As Boolean
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Property HasCastled() As Boolean
        Get
            Return castled
        End Get
        Set(ByVal value As Boolean)
            castled = value
        End Set
    End Property
End Class
