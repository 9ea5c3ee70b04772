' Stand-in for the designer program's common services (com.sap.bi.et.common): unique ids, the
' per-user settings kept in the registry, small helpers and the online help launcher.
Imports Microsoft.Win32

Namespace com.sap.bi.et.common

    Public Class BExGUID
        ''' <summary>A fresh unique id of 25 characters.</summary>
        Public Shared Function GetGuid25() As String
            Return Guid.NewGuid().ToString("N").Substring(0, 25).ToUpperInvariant()
        End Function
    End Class

    ''' <summary>
    ''' Per-user booleans under HKEY_CURRENT_USER\Software\SAP\BEx\(path), one value per key.
    ''' </summary>
    Public Class BExRegistryServices
        Private Const cRoot As String = "Software\SAP\BEx\"

        Public Shared Function RegistryGetBool(ByVal iPath As String, ByVal iKey As String, ByVal iDefault As Boolean) As Boolean
            Using lKey As RegistryKey = Registry.CurrentUser.OpenSubKey(cRoot & iPath)
                If lKey Is Nothing Then Return iDefault
                Dim lValue As Object = lKey.GetValue(iKey)
                If lValue Is Nothing Then Return iDefault
                Return CStr(lValue) = "1"
            End Using
        End Function

        Public Shared Sub RegistrySetBool(ByVal iPath As String, ByVal iKey As String, ByVal iValue As Boolean)
            Using lKey As RegistryKey = Registry.CurrentUser.CreateSubKey(cRoot & iPath)
                lKey.SetValue(iKey, If(iValue, "1", "0"))
            End Using
        End Sub
    End Class

    Public Class HelperFunctions
        Public Shared Function IIfString(ByVal iCond As Boolean, ByVal iTrue As String, ByVal iFalse As String) As String
            If iCond Then Return iTrue
            Return iFalse
        End Function
    End Class

End Namespace

Namespace com.sap.bi.et.common.Components

    Public Enum EnumHelpServiceType
        paramter
        object_bi
    End Enum

    ''' <summary>
    ''' The online help launcher. There is no help server here: it logs what help was asked for.
    ''' </summary>
    Public Module HelpLauncher
        Public Sub LaunchBIDocu(ByVal iName As String, ByVal iType As EnumHelpServiceType)
            appl.Log.Push("Help requested: " & iType.ToString() & " " & iName)
        End Sub
    End Module

End Namespace
