' 代用品: GrapeCity MultiRow (GrapeCity.Win.MultiRow.dll) の操作とショートカットキー
'   IAction, SelectionActions, ShortcutKeyManager.
' 製品のコードではない。frmH0322MT が使う範囲だけを自作したもの。

Namespace GrapeCity.Win.MultiRow

    Public Interface IAction
        Sub Execute(target As GcMultiRow)
    End Interface

    ''' <summary>現在セルを動かす操作 (どれも先に現在セルの CellValidating を通す)</summary>
    Public NotInheritable Class SelectionActions
        Private Sub New()
        End Sub

        ''' <summary>TabIndex 順で次の入力可能なタブストップのセル、行の終わりなら次の行の先頭</summary>
        Public Shared ReadOnly Property MoveToNextCell As IAction = New clsAction(Sub(g) g.subMoveCell(True, True))
        ''' <summary>現在の行 (無ければ先頭行) で TabIndex 順の最初の選択できるセル</summary>
        Public Shared ReadOnly Property MoveToFirstCell As IAction = New clsAction(Sub(g) g.subMoveFirst())
        ''' <summary>前の行の同じ名前のセル</summary>
        Public Shared ReadOnly Property MoveToPreviousRow As IAction = New clsAction(Sub(g) g.subMoveRow(-1))

        ' 既定のキー割当て用 (公開しない)
        Friend Shared ReadOnly MoveToPreviousCell As IAction = New clsAction(Sub(g) g.subMoveCell(False, True))
        ''' <summary>
        ''' Unlike MultiRow, where these actions are public and BeginEdit and CancelEdit belong to
        ''' EditingActions, here they are Friend and kept in SelectionActions.
        ''' </summary>
        Friend Shared ReadOnly MoveToNextRow As IAction = New clsAction(Sub(g) g.subMoveRow(1))
        Friend Shared ReadOnly MoveLeft As IAction = New clsAction(Sub(g) g.subMoveCell(False, False))
        Friend Shared ReadOnly MoveRight As IAction = New clsAction(Sub(g) g.subMoveCell(True, False))
        Friend Shared ReadOnly BeginEdit As IAction = New clsAction(Sub(g) g.fncBeginEdit(True))
        Friend Shared ReadOnly CancelEdit As IAction = New clsAction(Sub(g) g.subCancelEdit())
    End Class

    Friend Class clsAction
        Implements IAction

        Private ReadOnly mactRun As Action(Of GcMultiRow)

        Friend Sub New(actRun As Action(Of GcMultiRow))
            mactRun = actRun
        End Sub

        Public Sub Execute(target As GcMultiRow) Implements IAction.Execute
            mactRun(target)
        End Sub
    End Class

    ''' <summary>キー → 操作の割当て (既定: Tab / Shift+Tab / ↑ / ↓ / ← / → / F2 / Esc)</summary>
    Public Class ShortcutKeyManager
        Friend ReadOnly mdicKeys As New Dictionary(Of Keys, IAction)

        ''' <summary>
        ''' Only these eight keys are bound at the start; MultiRow's own manager begins with a much
        ''' longer list of bindings.
        ''' </summary>
        Friend Sub New()
            mdicKeys(Keys.Tab) = SelectionActions.MoveToNextCell
            mdicKeys(Keys.Tab Or Keys.Shift) = SelectionActions.MoveToPreviousCell
            mdicKeys(Keys.Up) = SelectionActions.MoveToPreviousRow
            mdicKeys(Keys.Down) = SelectionActions.MoveToNextRow
            mdicKeys(Keys.Left) = SelectionActions.MoveLeft
            mdicKeys(Keys.Right) = SelectionActions.MoveRight
            mdicKeys(Keys.F2) = SelectionActions.BeginEdit
            mdicKeys(Keys.Escape) = SelectionActions.CancelEdit
        End Sub

        Public Sub Register(action As IAction, key As Keys)
            mdicKeys(key) = action
        End Sub
    End Class

End Namespace
