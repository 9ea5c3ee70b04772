Imports System.IO
Imports System.Reflection

''' <summary>
''' Drives the library as its user does: loads the example's sample parameter set, shows editors on
''' a form, types, clicks and presses keys through the controls' own message handling.
''' </summary>
Public Module TestSupport
    ''' <summary>The test assembly's folder, which holds its data files (the runner's folder is the base directory).</summary>
    Public ReadOnly TestFolder As String = Path.GetDirectoryName(GetType(TestSupport).Assembly.Location)

    Public Function LoadSample() As WADcParameterSet
        Return New WADcParameterSet(Path.Combine(TestFolder, "SampleParameterSet.xml"))
    End Function

    ''' <summary>The parameter at a path of names below the root, such as "MARGINS/TOP".</summary>
    Public Function Param(ByVal iSet As WADcParameterSet, ByVal iPath As String) As WADcParameterInstance
        Dim lNode As XmlNode = iSet.ParameterRoot
        For Each lName As String In iPath.Split("/"c)
            lNode = lNode.SelectSingleNode("bi:param[@name='" & lName & "']", PSParameterSet.cNSMGR)
        Next
        Return CType(lNode, WADcParameterInstance)
    End Function

    ''' <summary>Shows the control on a new form and lets it load.</summary>
    Public Function Show(ByVal iControl As Control, Optional ByVal iWidth As Integer = 400, Optional ByVal iHeight As Integer = 700) As Form
        Dim lForm As New Form()
        lForm.ClientSize = New Size(iWidth, iHeight)
        lForm.StartPosition = FormStartPosition.Manual
        lForm.Location = New Point(0, 0)
        lForm.Controls.Add(iControl)
        lForm.Show()
        Pump()
        Return lForm
    End Function

    ''' <summary>The parameter set in a grid on a form, filled as the example host fills it; the caller closes the form.</summary>
    Public Function ShowGrid(ByVal iSet As WADcParameterSet, ByRef oTable As WADctlPropertiesTable) As Form
        oTable = New WADctlPropertiesTable()
        oTable.Dock = DockStyle.Fill
        Dim lForm As Form = Show(oTable, 420, 760)
        oTable.SetParameterset(iSet, oTable.Width, 1)
        Pump()
        Return lForm
    End Function

    Public Sub Pump()
        For i As Integer = 1 To 5
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>Calls a protected On... method of a control, as its window messages do.</summary>
    Public Sub Raise(ByVal iControl As Control, ByVal iMethod As String, ByVal iArgs As EventArgs)
        Dim lType As Type = iControl.GetType()
        Dim lMethod As MethodInfo = Nothing
        While lMethod Is Nothing
            lMethod = lType.GetMethod(iMethod, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly, Nothing, New Type() {iArgs.GetType()}, Nothing)
            If lMethod Is Nothing Then lMethod = lType.GetMethod(iMethod, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly)
            lType = lType.BaseType
        End While
        lMethod.Invoke(iControl, New Object() {iArgs})
        Pump()
    End Sub

    ''' <summary>Types the text into the focused control key by key, through its window messages.</summary>
    Public Sub TypeText(ByVal iControl As Control, ByVal iText As String)
        iControl.Focus()
        For Each lChar As Char In iText
            Dim lMsg As Message = Message.Create(iControl.Handle, &H102, New IntPtr(AscW(lChar)), IntPtr.Zero)
            SendMessage(iControl, lMsg)
        Next
        Pump()
    End Sub

    ''' <summary>Presses a key (with modifiers) on the control, as its key-down message does.</summary>
    Public Function PressKey(ByVal iControl As Control, ByVal iKeys As Keys) As KeyEventArgs
        Dim lArgs As New KeyEventArgs(iKeys)
        Raise(iControl, "OnKeyDown", lArgs)
        Return lArgs
    End Function

    Private Sub SendMessage(ByVal iControl As Control, ByRef iMsg As Message)
        Dim lMethod As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim lArgs As Object() = {iMsg}
        lMethod.Invoke(iControl, lArgs)
    End Sub

    ''' <summary>All controls of a type below the control, depth first.</summary>
    Public Function FindAll(Of T As Control)(ByVal iRoot As Control) As List(Of T)
        Dim lList As New List(Of T)
        For Each lChild As Control In iRoot.Controls
            If TypeOf lChild Is T Then lList.Add(CType(lChild, T))
            lList.AddRange(FindAll(Of T)(lChild))
        Next
        Return lList
    End Function
End Module
