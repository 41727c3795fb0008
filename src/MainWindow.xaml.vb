' Runs a two-player chess game in a WPF window that is also its own WCF service. The window hosts
' itself as the IPlayChess service and sends square clicks, colors, names, chat and new-game
' requests through a channel built from a configured endpoint, so pieces move only when an
' IPlayChess method runs on this instance. Startup opens the host and channel, signs in to the
' peer collaboration "near me" scope, registers the application and draws the pieces. After a name
' is entered, nearby peers are listed and one can be invited; on acceptance the inviter picks a
' random color and sends the opposite one with the opponent's name.
Imports System.Net.PeerToPeer
Imports System.Net.PeerToPeer.Collaboration
Imports System.ServiceModel
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Shapes
Imports System.Windows.Controls
''' <summary>
''' Interaction logic for MainWindow.xaml
''' </summary>
<System.ServiceModel.ServiceBehavior(InstanceContextMode:=System.ServiceModel.InstanceContextMode.Single)> 
Public Class MainWindow
    Inherits Window
    Implements IPlayChess


    ''' <summary>
    ''' Scratch position of the square being hit-tested in LocationCanvas_MouseLeftButtonDown; after
    ''' that loop it holds the last rectangle's position.
    ''' </summary>
    Private locRctX As Double
    Private locRctY As Double
    ''' <summary>
    ''' "White" or "Black" once a game is set up, Nothing before; it is sent with each click and
    ''' compared against piece type names.
    ''' </summary>
    Private pieceColor As String
    Private playerName As String
    Private otherPlayer As String

    ''' <summary>
    ''' Piece picked by the first click of a move, dimmed while held; Nothing between moves.
    ''' </summary>
    Private selectedPiece As UIElement

    Private rules As New ChessRules

    ''' <summary>
    ''' Built and registered in RegisterApp and passed to PeerNearMe.Invite, so the invitation names
    ''' this application.
    ''' </summary>
    Public p2pChessApp As PeerApplication
    ''' <summary>
    ''' Proxy that every outgoing game action goes through; created in StartService, so StartService
    ''' must run before any handler calls it.
    ''' </summary>
    Private channel As IPlayChess
    Private channelFactory As ChannelFactory(Of IPlayChess)
    Private host As ServiceHost

    ''' <summary>
    ''' Board squares are 44 units wide: column n sits at 44*n, so 308 is the eighth column, and
    ''' black's back rank is at top 0.
    ''' </summary>
    Private BlackCastlesCoords As Integer()() = New Integer(1)() {New Integer() {0, 0}, New Integer() {308, 0}}
    Private BlackKnightsCoords As Integer()() = New Integer(1)() {New Integer() {44, 0}, New Integer() {264, 0}}
    Private BlackBishopsCoords As Integer()() = New Integer(1)() {New Integer() {88, 0}, New Integer() {220, 0}}
    Private BlackQueenCoord As Integer() = {132, 0}
    Private BlackKingCoord As Integer() = {176, 0}

    ''' <summary>
    ''' White's back rank is at top 308, mirroring black's at 0; the pawn rows are 44 and 264.
    ''' </summary>
    Private WhiteCastlesCoords As Integer()() = New Integer(1)() {New Integer() {0, 308}, New Integer() {308, 308}}
    Private WhiteKnightsCoords As Integer()() = New Integer(1)() {New Integer() {44, 308}, New Integer() {264, 308}}
    Private WhiteBishopsCoords As Integer()() = New Integer(1)() {New Integer() {88, 308}, New Integer() {220, 308}}
    Private WhiteQueenCoord As Integer() = {132, 308}
    Private WhiteKingCoord As Integer() = {176, 308}


#Region "Load pieces"
    ''' <summary>
    ''' Adds pieces on top of whatever the canvas holds; NewGame and NewPeerButton_Click clear the
    ''' canvas first.
    ''' </summary>
    Private Sub LoadPieces()
        LoadBlackPieces()
        LoadWhitePieces()
    End Sub

    Private Sub LoadBlackPieces()
        For Each coord As Integer() In BlackCastlesCoords
            Dim blkCastle As New BlackCastle()
            Canvas.SetLeft(blkCastle, coord(0))
            Canvas.SetTop(blkCastle, coord(1))
            PiecesCanvas.Children.Add(blkCastle)
        Next

        For Each coord As Integer() In BlackKnightsCoords
            Dim blkKnight As New BlackKnight
            Canvas.SetLeft(blkKnight, coord(0))
            Canvas.SetTop(blkKnight, coord(1))
            PiecesCanvas.Children.Add(blkKnight)
        Next

        For Each coord As Integer() In BlackBishopsCoords
            Dim blkBishop As New BlackBishop
            Canvas.SetLeft(blkBishop, coord(0))
            Canvas.SetTop(blkBishop, coord(1))
            PiecesCanvas.Children.Add(blkBishop)
        Next

        Dim blkQueen As New BlackQueen
        Canvas.SetLeft(blkQueen, BlackQueenCoord(0))
        Canvas.SetTop(blkQueen, BlackQueenCoord(1))
        PiecesCanvas.Children.Add(blkQueen)

        Dim blkKing As New BlackKing
        Canvas.SetLeft(blkKing, BlackKingCoord(0))
        Canvas.SetTop(blkKing, BlackKingCoord(1))
        PiecesCanvas.Children.Add(blkKing)

        ' The body runs for i = 1 through 8, placing eight pawns at left 0, 44, … 308 on the
        ' second row (top 44).
        Dim i As Integer = 1
        Dim x As Double = 0
        Do
            Dim blkPawn As New BlackPawn
            Canvas.SetLeft(blkPawn, x)
            Canvas.SetTop(blkPawn, 44)
            PiecesCanvas.Children.Add(blkPawn)
            x += 44
            i += 1
        Loop While i < 9
    End Sub

    Private Sub LoadWhitePieces()
        For Each coord As Integer() In WhiteCastlesCoords
            Dim whtCastle As New WhiteCastle
            Canvas.SetLeft(whtCastle, coord(0))
            Canvas.SetTop(whtCastle, coord(1))
            PiecesCanvas.Children.Add(whtCastle)
        Next

        For Each coord As Integer() In WhiteKnightsCoords
            Dim whtKnight As New WhiteKnight
            Canvas.SetLeft(whtKnight, coord(0))
            Canvas.SetTop(whtKnight, coord(1))
            PiecesCanvas.Children.Add(whtKnight)
        Next

        For Each coord As Integer() In WhiteBishopsCoords
            Dim whtBishop As New WhiteBishop
            Canvas.SetLeft(whtBishop, coord(0))
            Canvas.SetTop(whtBishop, coord(1))
            PiecesCanvas.Children.Add(whtBishop)
        Next

        Dim whtQueen As New WhiteQueen
        Canvas.SetLeft(whtQueen, WhiteQueenCoord(0))
        Canvas.SetTop(whtQueen, WhiteQueenCoord(1))
        PiecesCanvas.Children.Add(whtQueen)

        Dim whtKing As New WhiteKing
        Canvas.SetLeft(whtKing, WhiteKingCoord(0))
        Canvas.SetTop(whtKing, WhiteKingCoord(1))
        PiecesCanvas.Children.Add(whtKing)

        ' The same eight-pawn loop as for black, on white's pawn row at top 264.
        Dim i As Integer = 1
        Dim x As Double = 0
        Do
            Dim whtPawn As New WhitePawn
            Canvas.SetLeft(whtPawn, x)
            Canvas.SetTop(whtPawn, 264)
            PiecesCanvas.Children.Add(whtPawn)
            x += 44
            i += 1
        Loop While i < 9

    End Sub

#End Region

#Region "Select or move piece"
    ''' <summary>
    ''' Selects or moves a piece
    ''' </summary>
    Public Sub SelectOrMovePiece(ByVal rctX As Double, ByVal rctY As Double, ByVal pceColor As String) Implements IPlayChess.SelectOrMovePiece
        ' Two-click protocol: this branch is the second click, which hands the held piece and the
        ' target square to ChessRules.MovePiece and then releases the selection whatever MovePiece
        ' did; pceColor is not checked here.
        If selectedPiece IsNot Nothing Then
            rules.MovePiece(selectedPiece, rctX, rctY, PiecesCanvas)
            selectedPiece.Opacity = 1
            selectedPiece = Nothing
        Else
            ' First click: finds the piece whose top-left equals the square's exactly, so piece
            ' and square positions must share the same 44-unit grid values.
            For Each cnvsChld As UIElement In PiecesCanvas.Children
                Dim pceX As Double = Canvas.GetLeft(cnvsChld)
                Dim pceY As Double = Canvas.GetTop(cnvsChld)

                If pceX = rctX And pceY = rctY Then
                    selectedPiece = cnvsChld
                    ' A UIElement's ToString gives its type name, so a WhiteQueen at (132, 308)
                    ' clicked with "White" is selected and dimmed, while a mismatch leaves nothing
                    ' selected and the next click starts over.
                    If selectedPiece.ToString.Contains(pceColor) Then
                        selectedPiece.Opacity = 0.4
                    Else
                        selectedPiece = Nothing
                    End If
                End If
            Next
        End If
    End Sub

#End Region

#Region "Assign properties"
    Public Sub AssignOpponentColor(ByVal color As String) Implements IPlayChess.AssignOpponentColor
        ' Keeps a color already chosen, so an instance that picked its own color in InvitePeer
        ' keeps it; NewPeerButton_Click resets it to Nothing so the next game's color is accepted.
        If pieceColor Is Nothing Then
            pieceColor = color
        End If

        ' Hides the name, peer and invite panels, since a game is now set up.
        If PeersGrid.Visibility = Visibility.Visible Then
            PeersGrid.Visibility = Visibility.Hidden
        End If

        If InviteButton.Visibility = Visibility.Visible Then
            InviteButton.Visibility = Visibility.Hidden
        End If

        If NameGrid.Visibility = Visibility.Visible Then
            NameGrid.Visibility = Visibility.Hidden
        End If

        SendButton.IsEnabled = True
        NewGameButton.IsEnabled = True

        ' Removing before adding keeps exactly one subscription to the shared PeerNearMeChanged
        ' event even when this method runs more than once.
        RemoveHandler PeerNearMe.PeerNearMeChanged, AddressOf PeerNearMeChangedCallback
        AddHandler PeerNearMe.PeerNearMeChanged, AddressOf PeerNearMeChangedCallback
        LocationCanvas.IsEnabled = True

        MessageBox.Show("Play with " & pieceColor & " pieces", "P2P Chess")
    End Sub
    Public Sub AssignOpponentName(ByVal name As String) Implements IPlayChess.AssignOpponentName
        ' Only fills a missing name, so a player who typed a name keeps it; InvitePeer sends the
        ' invitee's nickname here.
        If playerName Is Nothing Then
            playerName = name
        End If
    End Sub
#End Region

#Region "NewGame"
    Public Sub NewGame() Implements IPlayChess.NewGame
        ' Swaps the color: "White" becomes "Black", and "Black" or Nothing becomes "White"; each
        ' instance that runs this flips its own color, so two players on White and Black trade
        ' sides.
        If pieceColor = "White" Then
            pieceColor = "Black"
        Else
            pieceColor = "White"
        End If

        ' The board is cleared before reloading because LoadPieces only adds pieces.
        PiecesCanvas.Children.Clear()
        LoadPieces()
        MessageBox.Show("Play with " & pieceColor & " pieces.", "P2P Chess")
    End Sub
#End Region

#Region "Chat"

    Public Sub Chat(ByVal message As String, ByVal player As String) Implements IPlayChess.Chat
        ' Opens the chat pane on any incoming message so it is seen, then appends it as one
        ' "player: message" line.
        If ChatExpander.IsExpanded = False Then
            ChatExpander.IsExpanded = True
        End If

        ChatTxtBox.Text &= player & ": " & message & vbNewLine
    End Sub

#End Region

#Region "Find peers"
    Private Sub FindPeers()

        Dim peer As PeerNearMe
        Dim peersNearMeCollection As PeerNearMeCollection = PeerCollaboration.GetPeersNearMe()

        ' The invite button is shown whenever any peer is found, even if none is online and the
        ' list stays empty.
        If peersNearMeCollection.Count > 0 Then

            ' Nicknames are appended without clearing; NewPeerButton_Click clears the list before
            ' calling this.
            For Each peer In peersNearMeCollection
                If peer.IsOnline Then
                    PeersListBox.Items.Add(peer.Nickname)
                End If
            Next
            InviteButton.Visibility = Visibility.Visible
        Else
            MessageBox.Show("No peers are online." & vbNewLine & "Try again later.", "P2P Chess", MessageBoxButton.OK, MessageBoxImage.Information)
            PeersGrid.Visibility = Visibility.Hidden

        End If
    End Sub

#End Region

#Region "Invite Peer"

    Private Async Sub InvitePeer()
        ' Does nothing unless a nickname is selected in the list.
        If PeersListBox.SelectedIndex <> -1 Then
            Dim peerNick As String = PeersListBox.SelectedValue.ToString()
            Dim peer As PeerNearMe = Nothing
            ' Peers are fetched again so the invitation goes to a current PeerNearMe; if several
            ' share the nickname, the last match is used.
            Dim peersNearMeCollection = PeerCollaboration.GetPeersNearMe()

            For Each nearPeer As PeerNearMe In peersNearMeCollection
                If nearPeer.Nickname = peerNick Then
                    peer = nearPeer
                End If
            Next
            If peer Is Nothing Then
                MessageBox.Show(peerNick & " is offline", "P2P Chess", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Exit Sub
            End If
            ' Stored so PeerNearMeChangedCallback can warn when this opponent goes offline, and
            ' sent to the other side as its player name.
            otherPlayer = peer.Nickname
            WaitResponseGrid.Visibility = Visibility.Visible
            PeersGrid.Opacity = 0.5
            ' The invitation and the wait below are awaited, so the UI thread stays free and the wait
            ' panel shows.
            Dim response As PeerInvitationResponse = Await Task.Run(Function() peer.Invite(p2pChessApp, "Fancy a game of chess?", Nothing))

            If response.PeerInvitationResponseType = PeerInvitationResponseType.Accepted Then
                Dim imgColors As String() = {"White", "Black"}
                Dim rndGen As New Random
                ' Next(0, 2) returns 0 or 1, so the inviter gets "White" or "Black" with even
                ' odds; with 1 it plays Black and sends "White" below.
                Dim ndx As Integer = rndGen.Next(0, 2)
                pieceColor = imgColors(ndx)
                ' The wait panel stays up for these four seconds before the opponent is told its
                ' color.
                Await Task.Delay(4000)
                WaitResponseGrid.Visibility = Visibility.Hidden
                If pieceColor = "White" Then
                    channel.AssignOpponentColor("Black")
                Else
                    channel.AssignOpponentColor("White")
                End If
                ' Sends the invitee's nickname, which AssignOpponentName stores as the player name
                ' wherever none is set yet.
                channel.AssignOpponentName(otherPlayer)
                LocationCanvas.IsEnabled = True

            ElseIf response.PeerInvitationResponseType = PeerInvitationResponseType.Declined Then
                WaitResponseGrid.Visibility = Visibility.Hidden
                MessageBox.Show(otherPlayer & " declined your invitation.", "P2P Chess")
            ElseIf response.PeerInvitationResponseType = PeerInvitationResponseType.Expired Then
                WaitResponseGrid.Visibility = Visibility.Hidden
                MessageBox.Show("Invitation expired.", "P2P Chess", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
            ' The peer list is restored to full opacity after any response, accepted or not.
            PeersGrid.Opacity = 1
        End If
    End Sub
#End Region

#Region "Register application"
    Private Sub RegisterApp()
        ' Without a near-me sign-in no peers can be found or invited, so failure closes the
        ' window; Exit Sub leaves only this method.
        Try
            PeerCollaboration.SignIn(PeerScope.NearMe)
        Catch ptpEx As PeerToPeerException
            MessageBox.Show("Make sure that you're connected to a local network", "P2P Chess", MessageBoxButton.OK, MessageBoxImage.Error)
            Me.Close()
            Exit Sub
        End Try

        Dim peerApps As PeerApplicationCollection = PeerCollaboration.GetLocalRegisteredApplications()
        Dim count As Integer = peerApps.Count
        ' The Id must match the literal used in the search below, which finds an earlier
        ' registration of this application.
        p2pChessApp = New PeerApplication
        With p2pChessApp
            .Description = "P2P chess game"
            .Id = New Guid("faad461e-4d07-4ddb-99f2-94da5caa1124")
            ' The path is built from the current directory, so it points at the executable only
            ' when the program runs from its own folder.
            .Path = Environment.CurrentDirectory & "\P2P Chess.exe"
            .PeerScope = PeerScope.NearMe
        End With
        Dim peerApp As PeerApplication
        ' An earlier registration with the same Id is removed before registering again, so the
        ' stored entry takes this run's description and path; both branches end in the same
        ' RegisterApplication call.
        If count > 0 Then

            For Each peerApp In peerApps
                If peerApp.Id = New Guid("faad461e-4d07-4ddb-99f2-94da5caa1124") Then
                    PeerCollaboration.UnregisterApplication(peerApp, PeerApplicationRegistrationType.CurrentUser)
                    Exit For
                End If
            Next
            PeerCollaboration.RegisterApplication(p2pChessApp, PeerApplicationRegistrationType.CurrentUser)
        Else
            PeerCollaboration.RegisterApplication(p2pChessApp, PeerApplicationRegistrationType.CurrentUser)
        End If

    End Sub
#End Region

#Region "PeerNearMeChanged"
    Private Sub PeerNearMeChangedCallback(ByVal sender As Object, ByVal e As PeerNearMeChangedEventArgs)
        ' Only reacts once an opponent has been chosen, and only when that opponent's nickname
        ' reports going offline.
        If otherPlayer IsNot Nothing Then
            If e.PeerNearMe.Nickname = otherPlayer And e.PeerNearMe.IsOnline = False Then
                MessageBox.Show(otherPlayer & " is offline", "P2P Chess", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
        End If
    End Sub
#End Region

#Region "Start service"
    Private Sub StartService()
        ' Hosting the existing window object as the service needs the single instance context mode
        ' set on the class, so incoming calls act on this window's fields and controls.
        host = New ServiceHost(Me)
        host.Open()
        ' Endpoint settings come from the application configuration under this name; the host is
        ' opened first so this instance can already receive calls.
        channelFactory = New ChannelFactory(Of IPlayChess)("p2pChessClientEndpoint")
        channel = channelFactory.CreateChannel()
    End Sub
#End Region

#Region "Stop service"

    Private Sub StopService()
        If host IsNot Nothing Then
            ' Closes the factory before the host, and only while the host is not already closed;
            ' MainWindow_Closing calls this, including when RegisterApp closes the window.
            If host.State <> CommunicationState.Closed Then
                channelFactory.Close()
                host.Close()
            End If
        End If
    End Sub

#End Region
#Region "Handle Events"
    Private Sub LocationCanvas_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles LocationCanvas.MouseLeftButtonDown
        Dim mousX As Double = e.GetPosition(LocationCanvas).X
        Dim mousY As Double = e.GetPosition(LocationCanvas).Y

        ' Every child is read as a Rectangle, so the canvas must hold only rectangles; each is a
        ' 44-unit square.
        For Each rct As Shapes.Rectangle In LocationCanvas.Children
            locRctX = Canvas.GetLeft(rct)
            locRctY = Canvas.GetTop(rct)
            ' Strict bounds: a click at (100, 20) hits the square at (88, 0) because 88 < 100 <
            ' 132 and 0 < 20 < 44, while a click exactly on a grid line hits no square.
            If locRctX < mousX And locRctX + 44 > mousX Then
                If locRctY < mousY And locRctY + 44 > mousY Then
                    ' The click goes through the channel rather than to SelectOrMovePiece
                    ' directly, carrying this player's color so the receiver can check piece
                    ' ownership.
                    channel.SelectOrMovePiece(locRctX, locRctY, pieceColor)
                End If

            End If
        Next
    End Sub

    Private Sub MainWindow_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        StopService()
    End Sub

    Private Sub ShineRct_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles ShineRct.MouseLeftButtonDown
        Me.DragMove()
    End Sub

    Private Sub TitleBarRct_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles TitleBarRct.MouseLeftButtonDown
        Me.DragMove()
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub MinimizeButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles MinimizeButton.Click
        Me.WindowState = Windows.WindowState.Minimized
    End Sub

    Private Sub InviteButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles InviteButton.Click
        Me.InvitePeer()

    End Sub

    Private Sub SendButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles SendButton.Click
        If MessageTxtBox.Text <> String.Empty Then
            ' Sends through the channel with this player's name as the sender; empty text is
            ' ignored.
            channel.Chat(MessageTxtBox.Text, playerName)
            MessageTxtBox.Clear()
            MessageTxtBox.Focus()
        End If
    End Sub

    Private Sub EnterButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles EnterButton.Click
        ' Same logic as the Enter key in MainWindow_KeyDown; an empty name keeps the name panel up
        ' and refocuses it.
        If NameTxtBox.Text <> String.Empty Then
            playerName = NameTxtBox.Text
            NameGrid.Visibility = Windows.Visibility.Hidden
            PeersGrid.Visibility = Visibility.Visible
            FindPeers()
        Else
            NameTxtBox.Focus()
        End If
    End Sub

    Private Sub MainWindow_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles Me.KeyDown
        ' Enter only submits the name while the name panel is showing.
        If e.Key = Key.Enter And NameGrid.Visibility = Windows.Visibility.Visible Then
            If NameTxtBox.Text <> String.Empty Then
                playerName = NameTxtBox.Text
                NameGrid.Visibility = Windows.Visibility.Hidden
                PeersGrid.Visibility = Visibility.Visible
                FindPeers()
            Else
                NameTxtBox.Focus()
            End If
        End If
    End Sub

    Private Sub MainWindow_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' The service and channel come first so later handlers can use the channel; registration
        ' then signs in and may close the window.
        StartService()
        RegisterApp()

        LoadPieces()
    End Sub

    Private Sub NewGameButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles NewGameButton.Click
        Dim dlgAns As MessageBoxResult = MessageBox.Show("Are you sure you want to start a new game?" & vbNewLine & "Player colors will be switched.", "P2P Chess", MessageBoxButton.YesNo, MessageBoxImage.Exclamation)
        If dlgAns = MessageBoxResult.Yes Then
            ' The request goes through the channel, and each instance that receives it swaps its
            ' color and resets its board in NewGame.
            channel.NewGame()
        End If
    End Sub

    Private Sub NewPeerButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles NewPeerButton.Click
        ' With no name yet, the name panel comes first; after a name is entered it lists peers
        ' itself.
        If playerName Is Nothing Then
            NameGrid.Visibility = Visibility.Visible
            NameTxtBox.Focus()
        Else
            Dim dlgAns As MessageBoxResult = MessageBox.Show("Are you sure you want to invite a new peer?" & vbNewLine & "If a game is in progress it will end.", "P2P Chess", MessageBoxButton.YesNo)
            If dlgAns = MessageBoxResult.Yes Then
                SendButton.IsEnabled = False
                NewGameButton.IsEnabled = False
                LocationCanvas.IsEnabled = False
                ChatTxtBox.Clear()
                PeersListBox.Items.Clear()
                PiecesCanvas.Children.Clear()
                LoadPieces()
                ' Cleared so the next AssignOpponentColor call can set the color, since that
                ' method keeps any color already set.
                pieceColor = Nothing
                PeersGrid.Visibility = Visibility.Visible
                FindPeers()
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' InitializeComponent creates the XAML-defined controls that every handler here uses.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
