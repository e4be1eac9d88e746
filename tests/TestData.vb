<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Points the program's data folder at a new empty folder for each test.
''' </summary>
Public MustInherit Class TestData
    Implements IDisposable

    Protected Sub New()
        UseFolder(IO.Path.Combine(IO.Path.GetTempPath(), "vtest" & Guid.NewGuid.ToString("N")))
        clsShared.Download = String.Empty
    End Sub

    Protected Shared Sub UseFolder(ByVal strDir As String)
        IO.Directory.CreateDirectory(strDir)
        clsShared.DataDirectory = strDir
        clsShared.EventXmlFile = strDir & "\Home.xml"
    End Sub

    ''' <summary>
    ''' Values as the forms join them, written here with "|" for Chr(1).
    ''' </summary>
    Protected Shared Function Vals(ByVal strVals As String) As String
        Return Replace(strVals, "|", vbCtrlA)
    End Function

    Protected Shared Function Listed(ByVal dtDay As Date) As String
        Return New clsDateValues().GetDates(dtDay)
    End Function

    ''' <summary>
    ''' Starts the main window on the given names, the first one selected.
    ''' </summary>
    Protected Shared Function StartMain(ByVal ParamArray strNames() As String) As frmEvents
        Dim cfg As New clsXMLCfgFile(clsShared.ConfigXmlFile)
        For Each strName As String In strNames
            cfg.SaveItems("Name", strName)
        Next
        cfg.SaveSingleItem("SelectedName", strNames(0))
        Dim frm As New frmEvents
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    Protected Shared Function OpenForm(Of T As Form)() As T
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T).Last
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray
            frm.Dispose()
        Next
    End Sub

End Class
