' Checks and applies chess moves for pieces placed on a WPF Canvas, where squares are 44 units
' apart and each axis runs from 0 to 308. MovePiece records the piece's starting position and
' tentatively moves it when the geometry of its type allows. It then runs a fixed chain of checks
' (blocked paths, own pieces on the target, castling, capture, promotion), and any of them may put
' the piece back. All checks share the start-position fields and the capture flag: Move sets the
' flag, UndoMove returns the piece to its start and clears it, and only a move still flagged at
' the end can remove an enemy piece.
Imports System.Windows
Imports System.Windows.Controls

#Region "Chess Rules File"
Public Class ChessRules
    ' Methods of this class define the moving mechanisms of each pieces in the game of chess.
    Dim InitPieceX, InitPieceY As Double
    ''' <summary>
    ''' Controls the movement of the pieces according to specific movement rule.
    ''' </summary>
    ''' <param name="selectedPiece">The selected piece.</param>
    ''' <param name="rctX">The X-coordinate on which the piece moves to.</param>
    ''' <param name="rctY">The Y-coordinate on which the piece moves to.</param>
    ''' <param name="piecesCanvas">The canvas holding the chess pieces.</param>
    ''' <remarks><c>capture</c> variable locks the movement of piece when the move will result in capturing of the piece in the target position
    ''' after the whole process was executed.</remarks>
    Friend Sub MovePiece(ByRef selectedPiece As UIElement, rctX As Double, rctY As Double, ByRef piecesCanvas As Canvas)
        ' Taken before any Move call, so later checks still see the start square after the piece
        ' has been placed on the target.
        InitPieceX = Canvas.GetLeft(selectedPiece)
        InitPieceY = Canvas.GetTop(selectedPiece)
        Dim deltaX, deltaY As Integer
        ' A king move is accepted one row up or down with a column change of at most one square,
        ' or one column sideways on the same row. For example, from (176,308) to (220,264) gives
        ' dy = -44 and |dx| = 44. A two-square sideways request is rejected here and is left to
        ' Castle.
        If TypeOf selectedPiece Is WhiteKing = True Or TypeOf selectedPiece Is BlackKing = True Then
            If (rctY - InitPieceY = 44 = True Or rctY - InitPieceY = -44) And Math.Abs(rctX - InitPieceX) <= 44 Then
                Move(selectedPiece, rctX, rctY)
            ElseIf (rctX - InitPieceX = 44 = True Or rctX - InitPieceX = -44) And rctY = InitPieceY Then
                Move(selectedPiece, rctX, rctY)
            End If
        End If
        If TypeOf selectedPiece Is WhiteQueen = True Or TypeOf selectedPiece Is BlackQueen = True Then
            ' The two tests compare the upward distance with the signed horizontal distance, one
            ' test per diagonal. From (132,132) to (220,44) gives 132-44 = 88 and 220-132 = 88, so
            ' the first test is zero. A target equal to the start also passes.
            If InitPieceY - rctY - (rctX - InitPieceX) = 0 = True Or InitPieceY - rctY - (InitPieceX - rctX) = 0 = True Then
                Move(selectedPiece, rctX, rctY)
            ElseIf InitPieceX = rctX = True Or InitPieceY = rctY = True Then
                Move(selectedPiece, rctX, rctY)
            End If
        End If
        If TypeOf selectedPiece Is WhiteBishop = True Or TypeOf selectedPiece Is BlackBishop = True Then
            If InitPieceY - rctY - (rctX - InitPieceX) = 0 = True Or InitPieceY - rctY - (InitPieceX - rctX) = 0 = True Then
                Move(selectedPiece, rctX, rctY)
            End If
        End If
        ' Sharing a column or a row is enough here; pieces in the way are found later in
        ' PreventJumpingOfPieces.
        If TypeOf selectedPiece Is WhiteCastle = True Or TypeOf selectedPiece Is BlackCastle = True Then
            If InitPieceX = rctX Or InitPieceY = rctY = True Then
                Move(selectedPiece, rctX, rctY)
            End If
        End If
        If TypeOf selectedPiece Is WhiteKnight = True Or TypeOf selectedPiece Is BlackKnight = True Then
            ' Stored as Integer; a knight needs one axis at 44 and the other at 88.
            deltaX = Math.Abs(rctX - InitPieceX)
            deltaY = Math.Abs(rctY - InitPieceY)
            If deltaX = 44 And deltaY = 88 = True Or deltaX = 88 And deltaY = 44 = True Then
                Move(selectedPiece, rctX, rctY)
            End If
        End If
        ' Each pawn routine does nothing unless the piece is a pawn of its own colour, so both can
        ' be called for every piece.
        MoveWhitePawn(selectedPiece, rctX, rctY, piecesCanvas)
        MoveBlackPawn(selectedPiece, rctX, rctY, piecesCanvas)

        ' Order matters: the path and own-piece checks may undo the tentative move and clear
        ' capture before CapturePiece reads the flag, so an undone move never removes anything.
        PreventJumpingOfPieces(selectedPiece, rctX, rctY, piecesCanvas)
        AvoidTeamPieces(selectedPiece, rctX, rctY, piecesCanvas)
        Castle(selectedPiece, rctX, rctY, piecesCanvas)
        CapturePiece(selectedPiece, rctX, rctY, piecesCanvas)
        ' Cleared so the flag from this move cannot carry into the next call, where castling
        ' places the king without calling Move.
        capture = False
        ' Runs last and reads the piece's current top, so a pawn that was put back at its start is
        ' not promoted.
        PromotePawn(selectedPiece, piecesCanvas)
    End Sub
    ''' <summary>
    ''' White pawns advance toward smaller Y. The target must lie strictly above the start before
    ''' any of the three cases below is considered.
    ''' </summary>
    Private Sub MoveWhitePawn(ByRef selectedPiece As UIElement, rctX As Double, rctY As Double, ByRef piecesCanvas As Canvas)
        If TypeOf selectedPiece Is WhitePawn = True Then
            If InitPieceY - rctY > 0 = True Then
                ' While the target's Y is 176 or more, any straight advance onto an empty square
                ' is placed. For example, (132,264) to (132,176) is a two-square step, and its
                ' middle square is checked later in PreventJumpingOfPieces.
                If rctY >= 176 And rctX = InitPieceX Then
                    For Each ChessPiece As UIElement In piecesCanvas.Children
                        Dim pieceX As Double = Canvas.GetLeft(ChessPiece)
                        Dim PieceY As Double = Canvas.GetTop(ChessPiece)
                        ' Any piece on the target square blocks a straight pawn move, whether
                        ' friend or enemy.
                        If pieceX = rctX And PieceY = rctY Then
                            Return
                        End If
                    Next
                    Move(selectedPiece, rctX, rctY)
                ElseIf InitPieceY <= 176 And rctX = InitPieceX And InitPieceY - rctY = 44 Then
                    For Each ChessPiece As UIElement In piecesCanvas.Children
                        Dim pieceX As Double = Canvas.GetLeft(ChessPiece)
                        Dim PieceY As Double = Canvas.GetTop(ChessPiece)
                        If pieceX = rctX And PieceY = rctY = True Then
                            Return
                        End If
                    Next
                    Move(selectedPiece, rctX, rctY)
                End If
                Dim deltaX As Double = Math.Abs(InitPieceX - rctX)
                Dim deltaY As Double = Math.Abs(InitPieceY - rctY)
                ' A diagonal step of exactly one square forward is placed only when a black
                ' bishop, castle, knight, pawn or queen stands on the target; a black king there
                ' leaves the pawn unmoved. A straight move cannot also pass this test, because
                ' equal deltas would then need a deltaY of zero.
                If deltaX - deltaY = 0 And InitPieceY - rctY = 44 Then
                    For Each enemy As UIElement In piecesCanvas.Children
                        Dim pieceX As Double = Canvas.GetLeft(enemy)
                        Dim PieceY As Double = Canvas.GetTop(enemy)
                        If TypeOf enemy Is BlackBishop = True Or TypeOf enemy Is BlackCastle = True Or TypeOf enemy Is BlackKnight = True _
                            Or TypeOf enemy Is BlackPawn = True Or TypeOf enemy Is BlackQueen = True Then
                            If pieceX = rctX And PieceY = rctY = True Then
                                Move(selectedPiece, rctX, rctY)
                                ' Return stops the scan after the one piece on the target.
                                Return
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirror of MoveWhitePawn for black pawns, which advance toward larger Y: the straight-move
    ''' limit applies to targets above Y 176, and single steps are allowed from Y 132 on.
    ''' </summary>
    Private Sub MoveBlackPawn(ByRef selectedPiece As UIElement, rctX As Double, rctY As Double, ByRef piecesCanvas As Canvas)
        If TypeOf selectedPiece Is BlackPawn = True Then
            If rctY - InitPieceY > 0 = True Then
                ' A pawn at Y 132 moving to 176 fails this test and is handled by the single-step
                ' branch below.
                If rctY < 176 And rctX = InitPieceX Then
                    For Each ChessPiece As UIElement In piecesCanvas.Children
                        Dim pieceX As Double = Canvas.GetLeft(ChessPiece)
                        Dim PieceY As Double = Canvas.GetTop(ChessPiece)
                        If pieceX = rctX And PieceY = rctY Then
                            Return
                        End If
                    Next
                    Move(selectedPiece, rctX, rctY)
                ElseIf InitPieceY >= 132 And rctX = InitPieceX And rctY - InitPieceY = 44 Then
                    For Each ChessPiece As UIElement In piecesCanvas.Children
                        Dim pieceX As Double = Canvas.GetLeft(ChessPiece)
                        Dim PieceY As Double = Canvas.GetTop(ChessPiece)
                        If pieceX = rctX And PieceY = rctY = True Then
                            Return
                        End If
                    Next
                    Move(selectedPiece, rctX, rctY)
                End If
                Dim deltaX As Double = Math.Abs(InitPieceX - rctX)
                Dim deltaY As Double = Math.Abs(InitPieceY - rctY)
                ' One square diagonally forward, and only onto a white piece other than the king.
                If deltaX - deltaY = 0 And Math.Abs(InitPieceY - rctY) = 44 Then
                    For Each enemy As UIElement In piecesCanvas.Children
                        Dim pieceX As Double = Canvas.GetLeft(enemy)
                        Dim PieceY As Double = Canvas.GetTop(enemy)
                        If TypeOf enemy Is WhiteBishop = True Or TypeOf enemy Is WhiteCastle = True Or TypeOf enemy Is WhiteKnight = True _
                            Or TypeOf enemy Is WhitePawn = True Or TypeOf enemy Is WhiteQueen = True Then
                            If pieceX = rctX And PieceY = rctY = True Then
                                Move(selectedPiece, rctX, rctY)
                                Return
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Controls the movement of the piece to prevent the jumping of pieces in the line of the movement of the piece.
    ''' </summary>
    ''' <param name="selectedPiece">The selected piece.</param>
    ''' <param name="rctX">The X-coordinate on which the piece moves to.</param>
    ''' <param name="rctY">The Y-coordinate on which the piece moves to.</param>
    ''' <param name="piecesCanvas">The canvas that holds the chess pieces.</param>
    ''' <remarks>Disables the capabilities of the pieces to jump over other pieces in their movement. <c>UndoMove()</c> method is executed if the piece jumps over
    ''' other pieces inline with its movement.</remarks>
    Friend Sub PreventJumpingOfPieces(ByRef selectedPiece As UIElement, rctX As Double, rctY As Double, ByRef piecesCanvas As Canvas)
        ' For a castle piece, the move is undone by any piece in the starting column strictly
        ' between the start and target Y, or in the starting row strictly between the start and
        ' target X. Along an axis the piece did not travel, both comparisons cannot hold. The
        ' moved piece itself and any piece on the target are not strictly between.
        If TypeOf selectedPiece Is WhiteCastle = True Or TypeOf selectedPiece Is BlackCastle = True Then
            For Each Piece As UIElement In piecesCanvas.Children
                Dim pieceX As Double = Canvas.GetLeft(Piece)
                Dim pieceY As Double = Canvas.GetTop(Piece)
                If pieceX = InitPieceX And Not pieceY = InitPieceY = True Then
                    If pieceY < InitPieceY And pieceY > rctY = True Then
                        UndoMove(selectedPiece)
                    ElseIf pieceY > InitPieceY And pieceY < rctY = True Then
                        UndoMove(selectedPiece)
                    End If
                ElseIf pieceY = InitPieceY And Not pieceX = InitPieceX = True Then
                    If pieceX < InitPieceX And pieceX > rctX = True Then
                        UndoMove(selectedPiece)
                    ElseIf pieceX > InitPieceX And pieceX < rctX = True Then
                        UndoMove(selectedPiece)
                    End If
                End If
            Next
        End If
        If TypeOf selectedPiece Is WhiteBishop = True Or TypeOf selectedPiece Is BlackBishop = True Then
            For Each Piece As UIElement In piecesCanvas.Children
                Dim pieceX As Double = Canvas.GetLeft(Piece)
                Dim pieceY As Double = Canvas.GetTop(Piece)
                ' Pieces sharing a row or column with the start or the target cannot lie on the
                ' diagonal between them, so they are skipped. A remaining piece blocks when its Y
                ' is strictly between and it is diagonal to both ends. For example, a bishop
                ' moving from (44,264) to (176,132), with a piece at (88,220), gives deltas 44/44
                ' and 88/88, so the move is undone.
                If Not pieceX = InitPieceX And Not pieceY = InitPieceY And Not pieceX = rctX And Not pieceY = rctY = True Then
                    Dim deltaX1 As Double = Math.Abs(InitPieceX - pieceX)
                    Dim deltaY1 As Double = Math.Abs(InitPieceY - pieceY)
                    Dim deltaX2 As Double = Math.Abs(pieceX - rctX)
                    Dim deltaY2 As Double = Math.Abs(pieceY - rctY)
                    If pieceY < InitPieceY And pieceY > rctY Then
                        If deltaX1 - deltaY1 = 0 And deltaX2 - deltaY2 = 0 = True Then
                            UndoMove(selectedPiece)
                        End If
                    ElseIf pieceY > InitPieceY And pieceY < rctY = True Then
                        If deltaX1 - deltaY1 = 0 And deltaX2 - deltaY2 = 0 Then
                            UndoMove(selectedPiece)
                        End If
                    End If
                End If
            Next
        End If
        ' Only a two-square pawn advance needs a path check here.
        If TypeOf selectedPiece Is BlackPawn = True Or TypeOf selectedPiece Is WhitePawn = True Then
            If Math.Abs(rctY - InitPieceY) = 88 = True Then
                For Each ChessPiece As UIElement In piecesCanvas.Children
                    Dim pieceX As Double = Canvas.GetLeft(ChessPiece)
                    Dim PieceY As Double = Canvas.GetTop(ChessPiece)
                    ' For a two-square pawn move, a piece on the square the pawn passes over
                    ' undoes it.
                    If pieceX = InitPieceX And PieceY = (InitPieceY + rctY) / 2 Then
                        UndoMove(selectedPiece)
                    End If
                Next
            End If
        End If
        ' Queen paths are checked separately, after the castle, bishop and pawn checks.
        QueenDontJump(selectedPiece, rctX, rctY, piecesCanvas)
    End Sub
    ''' <summary>
    ''' Picks one path by comparing the start and the target: same row, else same column, else equal
    ''' distances on both axes. It then undoes and returns at the first piece strictly between. The
    ''' tests use the target even when the queen's move rule rejected it, and an undo then only
    ''' restores the start position.
    ''' </summary>
    Private Sub QueenDontJump(ByRef selectedPiece As UIElement, rctX As Double, rctY As Double, ByRef piecesCanvas As Canvas)
        If TypeOf selectedPiece Is WhiteQueen = True Or TypeOf selectedPiece Is BlackQueen = True Then
            If rctY = InitPieceY = True Then
                For Each Piece As UIElement In piecesCanvas.Children
                    Dim pieceX As Double = Canvas.GetLeft(Piece)
                    Dim pieceY As Double = Canvas.GetTop(Piece)
                    If pieceY = InitPieceY And Not pieceX = InitPieceX = True Then
                        If pieceX < InitPieceX And pieceX > rctX = True Then
                            UndoMove(selectedPiece)
                            Return
                        ElseIf pieceX > InitPieceX And pieceX < rctX = True Then
                            UndoMove(selectedPiece)
                            Return
                        End If
                    End If
                Next
            ElseIf rctX = InitPieceX = True Then
                For Each Piece As UIElement In piecesCanvas.Children
                    Dim pieceX As Double = Canvas.GetLeft(Piece)
                    Dim pieceY As Double = Canvas.GetTop(Piece)
                    If pieceX = InitPieceX And Not pieceY = InitPieceY = True Then
                        If pieceY < InitPieceY And pieceY > rctY = True Then
                            UndoMove(selectedPiece)
                            Return
                        ElseIf pieceY > InitPieceY And pieceY < rctY Then
                            UndoMove(selectedPiece)
                            Return
                        End If
                    End If
                Next
            ElseIf Math.Abs(rctX - InitPieceX) - Math.Abs(rctY - InitPieceY) = 0 Then
                For Each Piece As UIElement In piecesCanvas.Children
                    Dim pieceX As Double = Canvas.GetLeft(Piece)
                    Dim pieceY As Double = Canvas.GetTop(Piece)
                    If Not pieceX = InitPieceX And Not pieceY = InitPieceY And Not pieceX = rctX And Not pieceY = rctY Then
                        Dim deltaX1 As Double = Math.Abs(InitPieceX - pieceX)
                        Dim deltaY1 As Double = Math.Abs(InitPieceY - pieceY)
                        Dim deltaX2 As Double = Math.Abs(pieceX - rctX)
                        Dim deltaY2 As Double = Math.Abs(pieceY - rctY)
                        If pieceY < InitPieceY And pieceY > rctY = True Then
                            If deltaX1 - deltaY1 = 0 And deltaX2 - deltaY2 = 0 = True Then
                                UndoMove(selectedPiece)
                                Return
                            End If
                        ElseIf pieceY > InitPieceY And pieceY < rctY = True Then
                            If deltaX1 - deltaY1 = 0 And deltaX2 - deltaY2 = 0 = True Then
                                UndoMove(selectedPiece)
                                Return
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' True only while the piece stands on a target reached through Move during the current
    ''' MovePiece call. UndoMove and the end of MovePiece clear it, and CapturePiece acts only when
    ''' it is set.
    ''' </summary>
    Private capture As Boolean
    ''' <summary>
    ''' Controls the patterns of the pieces when they move.
    ''' </summary>
    ''' <param name="selectedPiece">The selected piece.</param>
    ''' <param name="rctX">The X-coordinate on which the piece moves to.</param>
    ''' <param name="rctY">The Y-coordinate on which the piece moves to.</param>
    ''' <param name="pieceCanvas">The canvas holding the chess pieces.</param>
    ''' <remarks><c>capture</c> variable locks the movement of piece when the move will result in capturing of the piece in the target position
    ''' after the whole process was executed.</remarks>
    Private Sub AvoidTeamPieces(ByRef selectedPiece As UIElement, rctX As Double, rctY As Double, ByRef pieceCanvas As Canvas)
        ' Colour is read from whether each element's ToString text contains White or Black. After
        ' an accepted move the moved piece itself stands on the target, so the move can stand only
        ' if that piece's Opacity is not 1; pieces whose Opacity is not 1 are ignored. The first
        ' match undoes the move and ends the scan.
        If selectedPiece.ToString.Contains("White") = True Then
            For Each Piece As UIElement In pieceCanvas.Children
                Dim pieceX As Double = Canvas.GetLeft(Piece)
                Dim pieceY As Double = Canvas.GetTop(Piece)
                If Piece.ToString.Contains("White") = True And pieceX = rctX And pieceY = rctY And Piece.Opacity = 1 = True Then
                    UndoMove(selectedPiece)
                    Exit For
                End If
            Next
        ElseIf selectedPiece.ToString.Contains("Black") = True Then
            For Each Piece As UIElement In pieceCanvas.Children
                Dim pieceX As Double = Canvas.GetLeft(Piece)
                Dim pieceY As Double = Canvas.GetTop(Piece)
                If Piece.ToString.Contains("Black") = True And pieceX = rctX And pieceY = rctY And Piece.Opacity = 1 = True Then
                    UndoMove(selectedPiece)
                    Exit For
                End If
            Next
        End If
    End Sub
    Private Sub CapturePiece(ByRef selectedPiece As UIElement, rctX As Double, rctY As Double, ByRef pieceCanvas As Canvas)
        ' Runs only if no earlier check undid the move. The moving piece's own text lacks the
        ' enemy colour word, so it never matches itself on the target.
        If capture = True Then
            If selectedPiece.ToString.Contains("White") Then
                For Each Piece As UIElement In pieceCanvas.Children
                    Dim pieceX As Double = Canvas.GetLeft(Piece)
                    Dim pieceY As Double = Canvas.GetTop(Piece)
                    ' The king test comes before the general colour test because a king's text
                    ' also contains Black. Moving onto the enemy king puts the mover back instead
                    ' of removing the king.
                    If Piece.ToString.Contains("BlackKing") = True And pieceX = rctX And pieceY = rctY Then
                        UndoMove(selectedPiece)
                        Return
                    ElseIf Piece.ToString.Contains("Black") = True And pieceX = rctX And pieceY = rctY Then
                        ' Leaving the loop right after Remove means at most one piece is taken,
                        ' and the loop does not go on over the changed Children collection.
                        pieceCanvas.Children.Remove(Piece)
                        Exit For
                    End If
                Next
            End If
            If selectedPiece.ToString.Contains("Black") Then
                For Each Piece As UIElement In pieceCanvas.Children
                    Dim pieceX As Double = Canvas.GetLeft(Piece)
                    Dim pieceY As Double = Canvas.GetTop(Piece)
                    If Piece.ToString.Contains("WhiteKing") = True And pieceX = rctX And pieceY = rctY = True Then
                        UndoMove(selectedPiece)
                        Return
                    ElseIf Piece.ToString.Contains("White") = True And pieceX = rctX And pieceY = rctY Then
                        pieceCanvas.Children.Remove(Piece)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' A white pawn at top 0, or a black pawn at top 308, is replaced by a new queen of its colour
    ''' at the same spot; the queen is added before the pawn is removed. The caller's selectedPiece
    ''' variable is not reassigned, so it still refers to the removed pawn.
    ''' </summary>
    Private Sub PromotePawn(ByRef selectedPiece As UIElement, ByRef piecesCanvas As Canvas)
        If TypeOf selectedPiece Is WhitePawn = True Then
            If Canvas.GetTop(selectedPiece) = 0 Then
                Dim Queen As New WhiteQueen
                Canvas.SetLeft(Queen, Canvas.GetLeft(selectedPiece))
                Canvas.SetTop(Queen, Canvas.GetTop(selectedPiece))
                piecesCanvas.Children.Add(Queen)
                piecesCanvas.Children.Remove(selectedPiece)
            End If
        ElseIf TypeOf selectedPiece Is BlackPawn = True Then
            If Canvas.GetTop(selectedPiece) = 308 Then
                Dim Queen As New BlackQueen
                Canvas.SetLeft(Queen, Canvas.GetLeft(selectedPiece))
                Canvas.SetTop(Queen, Canvas.GetTop(selectedPiece))
                piecesCanvas.Children.Add(Queen)
                piecesCanvas.Children.Remove(selectedPiece)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Controls the castle moves of the king and castle.
    ''' </summary>
    ''' <param name="selectedPiece">The selected piece.</param>
    ''' <param name="rctX">The X-coordinate on which the piece moves to.</param>
    ''' <param name="rctY">The Y-coordinate on which the piece moves to.</param>
    ''' <param name="pieceCanvas">The canvas holding the chess pieces.</param>
    ''' <remarks>This method accounts if the king has castle before. If the king has castled once then the castle move is disabled.</remarks>
    Private Sub Castle(ByRef selectedPiece As UIElement, rctX As Double, rctY As Double, ByRef pieceCanvas As Canvas)
        ' A king whose HasCastled flag is set leaves at once; this method is the only place in
        ' this code that sets the flag.
        If TypeOf selectedPiece Is WhiteKing = True Then
            Dim king As WhiteKing = selectedPiece
            If king.HasCastled = True Then
                Return
            End If
        ElseIf TypeOf selectedPiece Is BlackKing = True Then
            Dim king As BlackKing = selectedPiece
            If king.HasCastled = True Then
                Return
            End If
        End If
        ' The king's own rule rejects sideways steps of 88, so when this runs the king is still at
        ' its start and capture is False.
        If TypeOf selectedPiece Is WhiteKing = True Or TypeOf selectedPiece Is BlackKing = True Then
            ' Queenside: the king must move two squares left, and a castle must stand on the same
            ' row at X 0, 176 to the king's left, so the king must start at X 176. The king goes
            ' to 88 and the castle to 132.
            If InitPieceX - rctX = 88 = True And rctY = InitPieceY = True Then
                For Each Piece As UIElement In pieceCanvas.Children
                    If TypeOf Piece Is WhiteCastle = True Or TypeOf Piece Is BlackCastle = True Then
                        Dim pieceX As Double = Canvas.GetLeft(Piece)
                        Dim pieceY As Double = Canvas.GetTop(Piece)
                        If InitPieceX - pieceX = 176 = True And pieceY = InitPieceY = True And pieceX = 0 = True Then
                            For Each ChessPiece As UIElement In pieceCanvas.Children
                                Dim piecesX As Double = Canvas.GetLeft(ChessPiece)
                                Dim piecesY As Double = Canvas.GetTop(ChessPiece)
                                ' Any piece strictly between the castle and the king on that row
                                ' cancels castling, including pieces on the two squares both will
                                ' land on.
                                If piecesX > pieceX And piecesX < InitPieceX And piecesY = InitPieceY Then
                                    Return
                                End If
                            Next
                            ' Placed with SetLeft rather than Move, so capture stays False and
                            ' CapturePiece does nothing for a castling move.
                            Canvas.SetLeft(selectedPiece, 88)
                            Canvas.SetLeft(Piece, 132)
                            If TypeOf selectedPiece Is WhiteKing Then
                                Dim king As WhiteKing = selectedPiece
                                king.HasCastled = True
                            ElseIf TypeOf selectedPiece Is BlackKing = True Then
                                Dim king As BlackKing = selectedPiece
                                king.HasCastled = True
                            End If
                        End If
                    End If
                Next
            End If
            ' Kingside: the king must move two squares right, and a castle must stand at X 308,
            ' 132 to the king's right, which again requires a start at X 176. The king goes to 264
            ' and the castle to 220.
            If rctX - InitPieceX = 88 = True And rctY = InitPieceY = True Then
                For Each Piece As UIElement In pieceCanvas.Children
                    If TypeOf Piece Is WhiteCastle = True Or TypeOf Piece Is BlackCastle = True Then
                        Dim pieceX As Double = Canvas.GetLeft(Piece)
                        Dim pieceY As Double = Canvas.GetTop(Piece)
                        If pieceX - InitPieceX = 132 = True And pieceY = InitPieceY = True And pieceX = 308 = True Then
                            For Each ChessPiece As UIElement In pieceCanvas.Children
                                Dim piecesX As Double = Canvas.GetLeft(ChessPiece)
                                Dim piecesY As Double = Canvas.GetTop(ChessPiece)
                                If piecesX > InitPieceX And piecesX < pieceX And piecesY = InitPieceY Then
                                    Return
                                End If
                            Next
                            Canvas.SetLeft(selectedPiece, 264)
                            Canvas.SetLeft(Piece, 220)
                            If TypeOf selectedPiece Is WhiteKing Then
                                Dim king As WhiteKing = selectedPiece
                                king.HasCastled = True
                            ElseIf TypeOf selectedPiece Is BlackKing = True Then
                                Dim king As BlackKing = selectedPiece
                                king.HasCastled = True
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Places the piece on the target and marks a pending capture; the piece stays there unless a
    ''' later check calls UndoMove.
    ''' </summary>
    Private Sub Move(ByRef selectedPiece As UIElement, rctX As Double, rctY As Double)
        Canvas.SetLeft(selectedPiece, rctX)
        Canvas.SetTop(selectedPiece, rctY)
        capture = True
    End Sub
    ''' <summary>
    ''' Restores the position saved at the start of MovePiece and clears capture. Repeated calls
    ''' within one move all return the piece to the same start.
    ''' </summary>
    Private Sub UndoMove(ByRef selectedPiece As UIElement)
        Canvas.SetLeft(selectedPiece, InitPieceX)
        Canvas.SetTop(selectedPiece, InitPieceY)
        capture = False
    End Sub
End Class
#End Region
