' Stand-in for the designer program's two-column drop-down (com.sap.bi.et.common.BExControls.
' BExBCTwoColumnDD): an edit part and a button that opens a detached list of key / text rows.
Namespace com.sap.bi.et.common.BExControls.BExBCTwoColumnDD

    Public Interface IBExCBItemKeyText
        Function getKey() As String
    End Interface

    Public Class BExBCTwoColumnDropDown
        Public Enum EnumDDKeyValueMode
            normal
            Key2ReturnModeText
        End Enum
    End Class

    Public Class BExHistoryEnabledSet
        ''' <summary>The row whose key is iKey, or Nothing.</summary>
        Public Shared Function IListGetKeyEntry(ByVal iList As IList, ByVal iKey As String) As IBExCBItemKeyText
            If iList Is Nothing Then Return Nothing
            For Each lRow As Object In iList
                If TypeOf lRow Is IBExCBItemKeyText AndAlso CType(lRow, IBExCBItemKeyText).getKey() = iKey Then Return CType(lRow, IBExCBItemKeyText)
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>A value used before, kept in the history of a drop-down.</summary>
    Friend Class HistoryItem
        Implements IBExCBItemKeyText

        Private ReadOnly mKey As String

        Public Sub New(ByVal iKey As String)
            mKey = iKey
        End Sub

        Public Function getKey() As String Implements IBExCBItemKeyText.getKey
            Return mKey
        End Function

        Public Overrides Function ToString() As String
            Return mKey
        End Function
    End Class

    ''' <summary>
    ''' A key / text drop-down. The edit part shows the current row (its text, or its key in
    ''' Key2ReturnModeText mode); the button, Alt+Down or F4 open the list in a detached window,
    ''' where a click or Enter picks a row and Esc closes without change. With DropDownStyle
    ''' DropDown a typed text, committed by Enter or by leaving, becomes the key.
    ''' </summary>
    Public Class BExBCTwoColumnDetachedDropDown
        Inherits UserControl

        Private Shared ReadOnly smHistory As New Hashtable()

        Protected oDataSourceSetByMe As Boolean
        Private mDataSource As IList
        Private mHistoryKey As String
        Private mCurrent As IBExCBItemKeyText
        Private mKey As String = ""
        Private mText As String = ""
        Private mUpdating As Integer
        Private mDropDownStyle As ComboBoxStyle = ComboBoxStyle.DropDownList
        Private mAccessibleNameLocal As String
        Private ReadOnly mEdit As New TextBox()
        Private ReadOnly mButton As New Button()
        Private WithEvents mList As ListBox
        Private mPopup As Form

        Public Property DDKeyValueMode As BExBCTwoColumnDropDown.EnumDDKeyValueMode
        Public Property AccessibleNameBeginning As String

        Public Event SelectedKeyChanged As EventHandler
        Public Event TCKeyDown(ByVal e As KeyEventArgs)

        Public Sub New()
            mButton.Text = "v"
            mButton.Width = 16
            mButton.Dock = DockStyle.Right
            mButton.TabStop = False
            mEdit.Dock = DockStyle.Fill
            mEdit.BorderStyle = BorderStyle.None
            mEdit.ReadOnly = True
            Controls.Add(mEdit)
            Controls.Add(mButton)
            AddHandler mButton.Click, Sub() OpenList()
            AddHandler mButton.Paint, Sub(s, e) ControlPaint.DrawComboButton(e.Graphics, mButton.ClientRectangle, ButtonState.Normal)
            AddHandler mEdit.KeyDown, AddressOf Edit_KeyDown
            AddHandler mEdit.GotFocus, Sub(s, e) OnGotFocus(e)
            AddHandler mEdit.DoubleClick, Sub(s, e) OnDoubleClick(e)
            AddHandler mEdit.Leave, Sub() CommitTypedText()
        End Sub

#Region "Rows and the current row"
        Public Property DataSource() As IList
            Get
                Return mDataSource
            End Get
            Set(ByVal value As IList)
                oDataSourceSetByMe = True
                mDataSource = value
                Dim lRow As IBExCBItemKeyText = BExHistoryEnabledSet.IListGetKeyEntry(value, mKey)
                ' As a bound combo box, a list given while no row is current shows its first row.
                If lRow Is Nothing AndAlso mCurrent Is Nothing AndAlso mKey = "" AndAlso value IsNot Nothing AndAlso value.Count > 0 Then lRow = CType(value(0), IBExCBItemKeyText)
                If lRow IsNot Nothing Then SetCurrent(lRow, lRow.getKey(), lRow.ToString())
                oDataSourceSetByMe = False
            End Set
        End Property

        ''' <summary>Binds iList merged with the values used before under (application, key).</summary>
        Public Sub SetDataSourceWithHistoryOn(ByVal iApplication As String, ByVal iHistoryKey As String, ByVal iList As IList, ByVal iFlag As Boolean)
            mHistoryKey = iApplication & "/" & iHistoryKey
            Dim lMerged As New ArrayList()
            If iList IsNot Nothing Then lMerged.AddRange(iList)
            If smHistory.ContainsKey(mHistoryKey) Then
                For Each lKey As String In CType(smHistory(mHistoryKey), ArrayList)
                    If BExHistoryEnabledSet.IListGetKeyEntry(lMerged, lKey) Is Nothing Then lMerged.Add(New HistoryItem(lKey))
                Next
            End If
            DataSource = lMerged
        End Sub

        Public ReadOnly Property Key() As String
            Get
                Return mKey
            End Get
        End Property

        Public ReadOnly Property ValueText() As String
            Get
                Return mText
            End Get
        End Property

        Public ReadOnly Property MySelectedItem() As Object
            Get
                If mCurrent IsNot Nothing Then Return mCurrent
                Return mKey
            End Get
        End Property

        ''' <summary>The key: setting it selects the row of that key, or takes it as a free key.</summary>
        Public Overrides Property Text() As String
            Get
                ' Unlike Control.Text, which returns the text that a control shows, this getter
                ' returns the key. The edit part shows the row text unless Key2ReturnModeText is
                ' set, so Text and the visible text differ for a row whose text is not its key.
                Return mKey
            End Get
            Set(ByVal value As String)
                Dim lRow As IBExCBItemKeyText = BExHistoryEnabledSet.IListGetKeyEntry(mDataSource, value)
                SetCurrent(lRow, value, If(lRow Is Nothing, value, lRow.ToString()))
            End Set
        End Property

        Public Sub SetKey(ByVal iKey As String)
            Dim lRow As IBExCBItemKeyText = BExHistoryEnabledSet.IListGetKeyEntry(mDataSource, iKey)
            SetCurrent(lRow, iKey, If(lRow Is Nothing, "", lRow.ToString()))
        End Sub

        Public Sub SetKeyValue(ByVal iKey As String, ByVal iText As String)
            SetCurrent(BExHistoryEnabledSet.IListGetKeyEntry(mDataSource, iKey), iKey, iText)
        End Sub

        Private Sub SetCurrent(ByVal iRow As IBExCBItemKeyText, ByVal iKey As String, ByVal iText As String)
            mCurrent = iRow
            mKey = If(iKey, "")
            mText = If(iText, "")
            If DDKeyValueMode = BExBCTwoColumnDropDown.EnumDDKeyValueMode.Key2ReturnModeText Then
                mEdit.Text = mKey
            Else
                mEdit.Text = mText
            End If
        End Sub

        ''' <summary>A row picked or a text committed by the user.</summary>
        Private Sub UserSelected(ByVal iRow As IBExCBItemKeyText, ByVal iKey As String, ByVal iText As String)
            SetCurrent(iRow, iKey, iText)
            If mHistoryKey IsNot Nothing Then
                If Not smHistory.ContainsKey(mHistoryKey) Then smHistory(mHistoryKey) = New ArrayList()
                If Not CType(smHistory(mHistoryKey), ArrayList).Contains(iKey) Then CType(smHistory(mHistoryKey), ArrayList).Add(iKey)
            End If
            RaiseEvent SelectedKeyChanged(Me, EventArgs.Empty)
        End Sub

        Private Sub CommitTypedText()
            If mDropDownStyle <> ComboBoxStyle.DropDown Then Return
            Dim lShown As String = If(DDKeyValueMode = BExBCTwoColumnDropDown.EnumDDKeyValueMode.Key2ReturnModeText, mKey, mText)
            If mEdit.Text = lShown Then Return
            Dim lRow As IBExCBItemKeyText = BExHistoryEnabledSet.IListGetKeyEntry(mDataSource, mEdit.Text)
            UserSelected(lRow, mEdit.Text, If(lRow Is Nothing, mEdit.Text, lRow.ToString()))
        End Sub
#End Region

#Region "Style and editor"
        Public Property DropDownStyle() As ComboBoxStyle
            Get
                Return mDropDownStyle
            End Get
            Set(ByVal value As ComboBoxStyle)
                mDropDownStyle = value
                mEdit.ReadOnly = (value <> ComboBoxStyle.DropDown)
            End Set
        End Property

        Public Property AccessibleNameLocal() As String
            Get
                Return mAccessibleNameLocal
            End Get
            Set(ByVal value As String)
                mAccessibleNameLocal = value
                mEdit.AccessibleName = value
            End Set
        End Property

        Public Sub BeginUpdate()
            mUpdating += 1
            SuspendLayout()
        End Sub

        Public Sub EndUpdate()
            If mUpdating = 0 Then Return
            mUpdating -= 1
            ResumeLayout()
        End Sub

        ''' <summary>
        ''' This overload takes a start and a length, as TextBoxBase.Select does, and moves the
        ''' selection inside the inner edit box. The inherited parameterless Select still focuses
        ''' the UserControl itself.
        ''' </summary>
        Public Overloads Sub [Select](ByVal iStart As Integer, ByVal iLength As Integer)
            mEdit.Select(iStart, iLength)
        End Sub

        Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
            MyBase.OnBackColorChanged(e)
            mEdit.BackColor = BackColor
        End Sub

        Protected Overrides Sub OnForeColorChanged(ByVal e As EventArgs)
            MyBase.OnForeColorChanged(e)
            mEdit.ForeColor = ForeColor
        End Sub

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            mEdit.Font = Font
        End Sub

        Private Sub Edit_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            RaiseEvent TCKeyDown(e)
            If Not e.Handled Then OnKeyDown(e)
            If e.Handled Then Return
            If e.KeyData = (Keys.Down Or Keys.Alt) OrElse e.KeyCode = Keys.F4 Then
                OpenList()
                e.Handled = True
            ElseIf e.KeyCode = Keys.Enter Then
                CommitTypedText()
                e.Handled = True
            End If
        End Sub
#End Region

#Region "The detached list"
        Private Sub OpenList()
            If mPopup IsNot Nothing OrElse mDataSource Is Nothing Then Return
            mList = New ListBox()
            mList.Dock = DockStyle.Fill
            mList.IntegralHeight = False
            For Each lRow As Object In mDataSource
                mList.Items.Add(New ListRow(CType(lRow, IBExCBItemKeyText)))
                If lRow Is mCurrent Then mList.SelectedIndex = mList.Items.Count - 1
            Next
            mPopup = New Form()
            mPopup.Name = "BExBCTwoColumnDropDownList"
            mPopup.FormBorderStyle = FormBorderStyle.None
            mPopup.ShowInTaskbar = False
            mPopup.StartPosition = FormStartPosition.Manual
            mPopup.Bounds = New Rectangle(PointToScreen(New Point(0, Height)), New Size(Math.Max(Width, 200), Math.Min(200, 16 * mDataSource.Count + 4)))
            mPopup.Controls.Add(mList)
            AddHandler mPopup.Deactivate, Sub() CloseList()
            mPopup.Show(FindForm())
            mList.Focus()
        End Sub

        Private Sub CloseList()
            If mPopup Is Nothing Then Return
            Dim lPopup As Form = mPopup
            mPopup = Nothing
            lPopup.Close()
            lPopup.Dispose()
        End Sub

        Private Sub PickListRow()
            Dim lRow As ListRow = CType(mList.SelectedItem, ListRow)
            CloseList()
            If lRow Is Nothing Then Return
            UserSelected(lRow.Row, lRow.Row.getKey(), lRow.Row.ToString())
        End Sub

        Private Sub mList_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles mList.MouseClick
            PickListRow()
        End Sub

        Private Sub mList_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles mList.KeyDown
            If e.KeyCode = Keys.Enter Then
                PickListRow()
            ElseIf e.KeyCode = Keys.Escape Then
                CloseList()
            End If
        End Sub

        ''' <summary>A row of the list, shown as key and text in two columns.</summary>
        Private Class ListRow
            Public ReadOnly Row As IBExCBItemKeyText

            Public Sub New(ByVal iRow As IBExCBItemKeyText)
                Row = iRow
            End Sub

            Public Overrides Function ToString() As String
                Return Row.getKey().PadRight(12) & vbTab & Row.ToString()
            End Function
        End Class
#End Region

    End Class

End Namespace
