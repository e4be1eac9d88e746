Option Explicit On 
Option Strict On

Imports System.IO
Imports System.Xml


Public Class clsXMLDataBase

    ''' <summary>
    ''' Returns one row per matching element and one column per name in Cols, in Cols order.
    ''' Attributes not named in Cols are ignored, and requested attributes absent from a row stay
    ''' Nothing. Returns Nothing when there is no match.
    ''' </summary>
    Public Function SelectQuery(ByVal xmlFile As String, ByVal TableName As String, ByVal WhereKey As String, ByVal WhereVal As String, ByVal Cols As String) As String(,)

        ' WhereKey is NOT NECESSARILY Description
        ' "database","Description","BLOB","Description"

        Dim info As New System.IO.FileInfo(xmlFile)
        If Not info Is Nothing Then
            ' A missing file, or one shorter than 59 bytes, is treated as empty.
            If (Not info.Exists) OrElse info.Length < 59 Then Return Nothing
        End If

        ' Turn Cols into array of column names
        Dim ColList() As String = Split(Cols, ",")

        ' Load the xml doc
        Dim xmlDoc As New XmlDocument
        ' Outside the Try, so a load or parse error goes to the caller.
        xmlDoc.Load(xmlFile)

        Try
            ' The attribute must equal WhereVal exactly, with case counting. A WhereVal containing
            ' a double quote makes the XPath invalid, and the Catch then returns Nothing.
            Dim xmlNodes As XmlNodeList = xmlDoc.SelectNodes("/Vluke/" + TableName + "[@" + WhereKey + "=""" + WhereVal + """]")
            If Not xmlNodes Is Nothing AndAlso Not xmlNodes.Item(0) Is Nothing Then
                ' Initialize the result string array based on number of entries and number of columns
                Dim result(xmlNodes.Count - 1, UBound(ColList)) As String

                ' We have one or more matching nodes. 
                Dim I As Integer
                For I = 0 To xmlNodes.Count - 1
                    ' Get the current row
                    Dim xmlNode As XmlNode = xmlNodes.Item(I)

                    Dim attColl As XmlAttributeCollection = xmlNode.Attributes
                    Dim xAtt As XmlAttribute
                    ' Names are matched exactly, with case and spaces counting. With "Name,
                    ' Birthday" the second column is never filled. For a name repeated in Cols,
                    ' only its first column is filled.
                    For Each xAtt In attColl
                        ' Get the index to the column the attribute belongs to
                        Dim attIndex As Integer = Array.IndexOf(Of String)(ColList, xAtt.Name)

                        ' Only fill array if the requested column is in the file
                        If attIndex >= 0 Then result(I, attIndex) = xAtt.Value
                    Next xAtt
                Next I

                ' Return the result array
                Return result
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("clsXMLDatabase.SelectQuery:" & vbNewLine & ex.Message)
            clsShared.Log("clsXMLDatabase.SelectQuery: " & ex.Message, True)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same as SelectQuery but returns every element of the table.
    ''' </summary>
    Public Function SelectAllQuery(ByVal xmlFile As String, ByVal TableName As String, ByVal Cols As String) As String(,)
        ' Usage:
        '   "address","Contact","Name,Birthday" 

        Dim info As New System.IO.FileInfo(xmlFile)
        If Not info Is Nothing Then
            If (Not info.Exists) OrElse info.Length < 59 Then Return Nothing
        End If

        ' Turn Cols into array of column names
        Dim ColList() As String = Split(Cols, ",")

        ' Load the xml doc
        Dim xmlDoc As New XmlDocument
        xmlDoc.Load(xmlFile)

        Try
            Dim xmlNodes As XmlNodeList = xmlDoc.SelectNodes("/Vluke/" + TableName)
            If Not xmlNodes Is Nothing AndAlso Not xmlNodes.Item(0) Is Nothing Then
                ' Initialize the result string array based on number of entries and number of columns
                Dim result(xmlNodes.Count - 1, UBound(ColList)) As String

                ' We have one or more matching nodes.
                Dim I As Integer
                For I = 0 To xmlNodes.Count - 1
                    ' Get the current row
                    Dim xmlNode As XmlNode = xmlNodes.Item(I)

                    ' Iterate through the attributes of the row.
                    Dim attColl As XmlAttributeCollection = xmlNode.Attributes
                    Dim xAtt As XmlAttribute
                    For Each xAtt In attColl
                        ' Get the index to the column the attribute belongs to
                        Dim attIndex As Integer = Array.IndexOf(Of String)(ColList, xAtt.Name)

                        ' Only fill array if the requested column is in the file
                        If attIndex >= 0 Then result(I, attIndex) = xAtt.Value
                    Next xAtt
                Next I

                Return result
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("clsXMLDatabase.SelectAllQuery:" & vbNewLine & ex.Message)
            clsShared.Log("clsXMLDatabase.SelectAllQuery: " + ex.Message, True)
            Return Nothing
        End Try
    End Function

    Public Shared Function SelectQuery(ByVal TableName As String, ByVal WhereKey As String, ByVal WhereVal As String, ByVal Cols As String) As String(,)
        Return New clsXMLDataBase().SelectQuery(clsShared.EventXmlFile, TableName, WhereKey, WhereVal, Cols)
    End Function

    Public Shared Function SelectAllQuery(ByVal TableName As String, ByVal Cols As String) As String(,)
        Return New clsXMLDataBase().SelectAllQuery(clsShared.EventXmlFile, TableName, Cols)
    End Function

    ''' <summary>
    ''' Appends a record: Vals split on vbCtrlA in Cols order. Without an ID in Cols it gets the
    ''' table's highest ID + 1, and without Modified it is stamped with now.
    ''' </summary>
    Public Shared Sub InsertNode(ByVal TableName As String, ByVal Cols As String, ByVal Vals As String)
        AddNode(TableName, Cols, Vals, True)
    End Sub

    ''' <summary>
    ''' Like InsertNode, but with no Modified stamp, so the next synchronization stamps and sends it.
    ''' </summary>
    Public Shared Sub InsertNodeAtEnd(ByVal TableName As String, ByVal Cols As String, ByVal Vals As String)
        AddNode(TableName, Cols, Vals, False)
    End Sub

    Private Shared Sub AddNode(ByVal TableName As String, ByVal Cols As String, ByVal Vals As String, ByVal blnStamp As Boolean)
        Dim info As New FileInfo(clsShared.EventXmlFile)
        If (Not info.Exists) OrElse info.Length < 59 Then
            ' The same 59 bytes clsSynchronize.CreateSyncFile writes.
            File.WriteAllText(clsShared.EventXmlFile, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & "<Vluke>" & vbCrLf & "</Vluke>" & vbCrLf)
        End If

        Dim xmlDoc As New XmlDocument
        xmlDoc.Load(clsShared.EventXmlFile)
        Dim ColList() As String = Split(Cols, ",")
        Dim ValList() As String = Split(Vals, vbCtrlA)
        Dim NewElement As XmlElement = xmlDoc.CreateElement(TableName)

        If Array.IndexOf(ColList, "ID") < 0 Then
            Dim intMax As Integer = 0
            For Each xmlNode As XmlNode In xmlDoc.SelectNodes("/Vluke/" & TableName)
                intMax = Math.Max(intMax, CInt(Val(xmlNode.Attributes("ID").Value)))
            Next
            NewElement.SetAttribute("ID", CStr(intMax + 1))
        End If
        For n As Integer = 0 To UBound(ColList)
            NewElement.SetAttribute(ColList(n), ValList(n))
        Next
        If blnStamp AndAlso Array.IndexOf(ColList, "Modified") < 0 Then
            NewElement.SetAttribute("Modified", Format(Now, "MM/dd/yyyy HH:mm:ss"))
        End If

        xmlDoc.DocumentElement.AppendChild(NewElement)
        xmlDoc.Save(clsShared.EventXmlFile)
    End Sub

    ''' <summary>
    ''' Sets the named attributes of record ID; Modified becomes now unless Cols holds it.
    ''' </summary>
    Public Shared Sub UpdateNode(ByVal TableName As String, ByVal ID As String, ByVal Cols As String, ByVal Vals As String)
        Dim xmlDoc As New XmlDocument
        xmlDoc.Load(clsShared.EventXmlFile)
        Dim UpdateElement As XmlElement = CType(xmlDoc.SelectSingleNode("/Vluke/" & TableName & "[@ID=""" & ID & """]"), XmlElement)
        If UpdateElement Is Nothing Then Return

        Dim ColList() As String = Split(Cols, ",")
        Dim ValList() As String = Split(Vals, vbCtrlA)
        For n As Integer = 0 To UBound(ColList)
            UpdateElement.SetAttribute(ColList(n), ValList(n))
        Next
        If Array.IndexOf(ColList, "Modified") < 0 Then
            UpdateElement.SetAttribute("Modified", Format(Now, "MM/dd/yyyy HH:mm:ss"))
        End If
        xmlDoc.Save(clsShared.EventXmlFile)
    End Sub

    ''' <summary>
    ''' blnSync False is a user's delete: with a SyncUser set, the record first goes to the web
    ''' marked "***deleted***". True is the synchronization's own removal, local only.
    ''' </summary>
    Public Shared Sub RemoveNode(ByVal TableName As String, ByVal ID As String, ByVal blnSync As Boolean)
        If Not blnSync AndAlso Len(New clsXMLCfgFile(clsShared.ConfigXmlFile).GetSingleItem("SyncUser")) > 0 Then
            Dim strCols As String = "ID,Name,Address,Contact,Connection,Birthday,Modified"
            If TableName = "Recurring" Then strCols = "ID,Description,Occurs,Month1,Date1,Year1,DayNum,Period,Time,Modified"
            Dim row(,) As String = SelectQuery(TableName, "ID", ID, strCols)
            If row IsNot Nothing Then
                ' Occurs (Recurring) or Address (Contact) carries the marker.
                row(0, 2) = "***deleted***"
                row(0, row.GetUpperBound(1)) = Format(Now, "MM/dd/yyyy HH:mm:ss")
                Call New clsSynchronize(False).InsertUpdate(row, TableName, True)
            End If
        End If

        Dim xmlDoc As New XmlDocument
        xmlDoc.Load(clsShared.EventXmlFile)
        Dim xmlNode As XmlNode = xmlDoc.SelectSingleNode("/Vluke/" & TableName & "[@ID=""" & ID & """]")
        If xmlNode IsNot Nothing Then
            xmlDoc.DocumentElement.RemoveChild(xmlNode)
            xmlDoc.Save(clsShared.EventXmlFile)
        End If
    End Sub

End Class
