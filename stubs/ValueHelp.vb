' Stand-in for the designer program's value help (com.sap.bi.et.wad.WADServices): the rows and
' lists of a value help, read from the value lists of the item-type definitions. In the designer
' they come from a server, which is not rebuilt here.
Imports com.sap.bi.et.common.BExControls.BExBCTwoColumnDD
Imports com.sap.bi.et.wad.wadconst

Namespace com.sap.bi.et.wad.WADServices

    ''' <summary>One row of a value help.</summary>
    Public Class WADKeyValue
        Implements IBExCBItemKeyText

        Public KeyValue As String
        Public Text As String
        Public DisplayText As String
        Public mF4Type As String
        ''' <summary>The row was made locally and is not from the value help.</summary>
        Public mArtificial As Boolean

        Public Function getKey() As String Implements IBExCBItemKeyText.getKey
            Return KeyValue
        End Function

        Public Overrides Function ToString() As String
            Return DisplayText
        End Function
    End Class

    ''' <summary>The result of a value help: its rows.</summary>
    Public Class WADKeyValueSet
        Inherits ArrayList

        ''' <summary>Bit 64 or 128: the value help is not available.</summary>
        Public ResultSubrc As Integer
        Public ResultMessages As String = ""

        ''' <summary>The name and the key-value kind of a result are not kept: rows carry their own key and text.</summary>
        Public Sub New(ByVal iName As String, Optional ByVal iIsKeyValue As Boolean = False)
        End Sub

        Public Overloads Function Add(ByVal iSeq As Long, ByVal iLevel As Integer, ByVal iRowId As String, ByVal iKey As String, ByVal iText As String,
                                      ByVal iDescription As String, ByVal iFlag As Boolean, ByVal iTimestamp As Date, ByVal iF4Type As String,
                                      ByVal iArtificial As Boolean) As WADKeyValue
            Dim lRow As New WADKeyValue()
            lRow.KeyValue = iKey
            lRow.Text = iText
            lRow.DisplayText = If(String.IsNullOrEmpty(iText), iKey, iText)
            lRow.mF4Type = iF4Type
            lRow.mArtificial = iArtificial
            MyBase.Add(lRow)
            Return lRow
        End Function

        Public Sub EndInit()
        End Sub

        Public Shared Function GetValueKey(ByVal iList As IList, ByVal iKey As String) As IBExCBItemKeyText
            Return BExHistoryEnabledSet.IListGetKeyEntry(iList, iKey)
        End Function
    End Class

    Public Class WADF4HelpProvider
        ''' <summary>The whole value help of the parameter: "not set" first, then its value list.</summary>
        Public Shared Function getDtv(ByVal iParam As WADcParameterInstance) As WADKeyValueSet
            Dim lMD As WADcMDParam = iParam.MDParam
            Dim lSet As New WADKeyValueSet(iParam.ParamName, lMD.isKeyValue)
            Dim lValues As XmlNodeList = lMD.Values
            If lValues.Count = 0 Then
                lSet.ResultSubrc = 64
                lSet.ResultMessages = "No value help for " & iParam.ParamName
                Return lSet
            End If
            lSet.Add(0, 1, "", "%NV%", GlobalConst.cNoValueText(iParam.IndeterminedText), "", False, Date.Now, lMD.F4TYPE, True)
            For Each lValue As XmlElement In lValues
                lSet.Add(lSet.Count, 1, "", lValue.GetAttribute("key"), lValue.GetAttribute("text"), "", False, Date.Now, lMD.F4TYPE, False)
            Next
            Return lSet
        End Function

        ''' <summary>The row of the current value, or Nothing.</summary>
        Public Shared Function GetValueRow(ByVal iParam As WADcParameterInstance) As WADKeyValue
            Return CType(WADKeyValueSet.GetValueKey(getDtv(iParam), iParam.Value), WADKeyValue)
        End Function
    End Class

End Namespace
