' WCF service contract for sending a piece selection or move, the opponent's color and name, a
' new-game signal and chat text to the other side.
Imports System.ServiceModel
<ServiceContract()> _
Public Interface IPlayChess

    ''' <summary>
    ''' One-way operations send no reply back to the caller, so each one must stay a Sub with no
    ''' return value.
    ''' </summary>
    <OperationContract(IsOneWay:=True)> _
    Sub SelectOrMovePiece(ByVal rctX As Double, ByVal rctY As Double, ByVal pcColor As String)

    <OperationContract(IsOneWay:=True)> _
    Sub AssignOpponentColor(ByVal myColor As String)

    <OperationContract(IsOneWay:=True)> _
    Sub AssignOpponentName(ByVal name As String)

    <OperationContract(IsOneWay:=True)> _
    Sub NewGame()

    <OperationContract(IsOneWay:=True)> _
    Sub Chat(ByVal message As String, ByVal player As String)

End Interface
