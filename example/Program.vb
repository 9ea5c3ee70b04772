' The designer's part and no more: loads a parameter-set file (the first argument, else the sample
' beside the program), shows it in a WADctlPropertiesTable and prints the edited parameter set
' when the window closes.
Imports System.IO
Imports com.sap.bi.et.wad.prop3
Imports com.sap.bi.et.wad.WADServices

Module Program
    <STAThread>
    Sub Main(ByVal iArgs() As String)
        Dim lFile As String = If(iArgs.Length > 0, iArgs(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleParameterSet.xml"))
        Dim lSet As New WADcParameterSet(lFile)
        Dim lForm As New Form()
        lForm.Text = "Properties - " & Path.GetFileName(lFile)
        lForm.ClientSize = New Size(420, 760)
        Dim lTable As New WADctlPropertiesTable()
        lTable.Dock = DockStyle.Fill
        lForm.Controls.Add(lTable)
        AddHandler lForm.Shown, Sub() lTable.SetParameterset(lSet, lTable.Width, 1)
        Application.Run(lForm)
        lSet.Document.Save(Console.Out)
        Console.Out.WriteLine()
    End Sub
End Module
