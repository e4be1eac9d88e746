Option Explicit On 
Option Strict On

Imports System.IO
Imports System.Xml


Public Class clsPrompt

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

End Class
