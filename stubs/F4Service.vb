' Stand-in for the designer program's value-help services (com.sap.bi.et.common.F4Service): the
' provider of the "F4:PARAM" service, whose dialog offers the parameter's value list and a field
' for a typed value.
Imports com.sap.bi.et.common.F4Service.IF_F4StandardInterfaces
Imports com.sap.bi.et.wad.WADServices

Namespace com.sap.bi.et.common.F4Service.IF_F4StandardInterfaces

    Public Interface F4DialogReturnValuesService
        Function Invoke(ByVal iArgs As Object(), ByVal iOwner As IWin32Window) As Object()
    End Interface

End Namespace

Namespace com.sap.bi.et.common.F4Service

    Public Class F4DefaultServiceProvider
        Private Shared ReadOnly smDefInstance As New F4DefaultServiceProvider()
        Private ReadOnly mServices As New Hashtable()

        Private Sub New()
            mServices("F4:PARAM") = New ParameterValueHelp()
        End Sub

        Public Shared ReadOnly Property DefInstance() As F4DefaultServiceProvider
            Get
                Return smDefInstance
            End Get
        End Property

        ''' <summary>The service registered under the key, or Nothing.</summary>
        Public Function ObtainF4Service(ByVal iKey As String, ByVal iContext As Object) As Object
            Return mServices(iKey)
        End Function
    End Class

    ''' <summary>
    ''' The value help of a parameter: a dialog with its value list and a field for a typed value.
    ''' OK writes the choice into the parameter and returns it; Cancel returns Nothing.
    ''' </summary>
    Friend Class ParameterValueHelp
        Implements F4DialogReturnValuesService

        Public Function Invoke(ByVal iArgs As Object(), ByVal iOwner As IWin32Window) As Object() Implements F4DialogReturnValuesService.Invoke
            Dim lParam As WADcParameterInstance = CType(iArgs(1), WADcParameterInstance)
            Dim lValues As WADKeyValueSet = WADF4HelpProvider.getDtv(lParam)
            Using lDialog As New Form(), lList As New ListBox(), lText As New TextBox(), lOK As New Button(), lCancel As New Button()
                lDialog.Text = "Value Help: " & lParam.LabelText
                lDialog.Name = "F4ParamDialog"
                lDialog.ClientSize = New Size(300, 240)
                lDialog.StartPosition = FormStartPosition.CenterParent
                lList.SetBounds(8, 8, 284, 160)
                lList.Items.AddRange(lValues.ToArray())
                lText.SetBounds(8, 176, 284, 20)
                lText.Text = If(lParam.IsNotSet, "", lParam.Value)
                lOK.Text = "OK" : lOK.DialogResult = DialogResult.OK : lOK.SetBounds(136, 206, 75, 26)
                lCancel.Text = "Cancel" : lCancel.DialogResult = DialogResult.Cancel : lCancel.SetBounds(217, 206, 75, 26)
                AddHandler lList.SelectedIndexChanged, Sub() lText.Text = CType(lList.SelectedItem, WADKeyValue).KeyValue
                AddHandler lList.DoubleClick, Sub() lDialog.DialogResult = DialogResult.OK
                lDialog.Controls.AddRange(New Control() {lList, lText, lOK, lCancel})
                lDialog.AcceptButton = lOK
                lDialog.CancelButton = lCancel
                If lDialog.ShowDialog(iOwner) <> DialogResult.OK Then Return Nothing
                Dim lRow As WADKeyValue = CType(WADKeyValueSet.GetValueKey(lValues, lText.Text), WADKeyValue)
                If lRow IsNot Nothing AndAlso lRow.KeyValue = "%NV%" Then
                    lParam.setValue("", True)
                Else
                    lParam.setValue(lText.Text, If(lRow Is Nothing, "%NV%", lRow.Text))
                End If
                Return New Object() {lParam.Value}
            End Using
        End Function
    End Class

End Namespace
