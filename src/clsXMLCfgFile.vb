Imports System.Xml
Imports Valdefen.clsShared
Public Class clsXMLCfgFile
    'Location of the configuration file
    Private mFileName As String

    Private Sub InitializeConfigFile()
        Dim fi As System.IO.FileInfo
        Dim writer As System.IO.StreamWriter

        'Ensure the config file exists
        fi = New System.IO.FileInfo(mFileName)

        ' A fresh file written below is exactly 75 bytes: the header line is 38 characters,
        ' "<configuration>" is 15 and "</configuration>" is 16, plus CRLF on each line, so 40 + 17
        ' + 18. Any existing file shorter than that is replaced by the empty skeleton.
        If Not fi.Exists OrElse fi.Length < 75 Then
            'Define the xml header (version and character encoding)
            writer = New System.IO.StreamWriter( _
             System.IO.File.Open(mfilename, IO.FileMode.Create))
            writer.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")

            'make the root node
            writer.WriteLine("<configuration>")

            'Close the root node
            writer.WriteLine("</configuration>")

            'Close the stream
            writer.Close()
        End If

    End Sub

    Public Sub New(ByVal PathAndName As String)
        'Define the config file location
        mFileName = PathAndName

        'Make sure there's something there to be read
        InitializeConfigFile()
    End Sub

    Public Function GetSingleItem(ByVal parent As String) As String
        'Given the parent node,
        'Get the single matching child
        Dim xreader As XmlDocument
        Dim xparent As XmlNode
        Dim rtnvalue As String = ""

        Try
            'Open the config file
            xreader = New XmlDocument()
            ' The file is reloaded on every call, so each read sees the latest saved state.
            xreader.Load(mFileName)

            'Find the one item we're looking for at the parent level
            xparent = xreader.DocumentElement.SelectSingleNode("/configuration/" & parent)

            ' A missing node and an empty one both give "".
            If Not xparent Is Nothing Then
                rtnvalue = xparent.InnerText
            End If

        Catch ex As Exception
            ' Errors are shown and logged, not rethrown, so callers only see the default value.
            MsgBox("GetSingleItem: " & ex.Message)
            clsShared.Log("GetSingleItem: " & ex.Message, True)
        End Try

        Return rtnvalue
    End Function

    Public Function GetItems(ByVal parent As String) As String()
        'Given the parent node,
        'Get every child of the parent node
        Dim xNodelist As XmlNodeList
        Dim xreader As XmlDocument
        Dim ranges As String()
        Dim i As Int32
        Dim newindex As Int32
        ' The result stays Nothing when nothing matches or loading fails, not an empty array.
        ranges = Nothing

        Try
            'Open the config file
            xreader = New XmlDocument()
            xreader.Load(mFileName)

            'Get all matching nodes at that level
            xNodelist = xreader.SelectNodes("/configuration/" & parent)

            'if there is something to be received, 
            If Not xNodelist.Item(0) Is Nothing Then
                'Put those nodes into a data structure
                'and pass back that data structure
                newindex = xNodelist.Count - 1
                ReDim ranges(newindex)
                For i = 0 To newindex
                    ranges(i) = xNodelist.Item(i).InnerText
                Next
            End If

        Catch ex As Exception
            MsgBox("GetItems: " & ex.Message)
            clsShared.Log("GetItems: " & ex.Message, True)
        End Try

        Return ranges
    End Function

    Public Sub RemoveItem(ByVal parent As String, ByVal value As String)
        'Given the parent node, and the value,
        'remove the matching child node (if it exists)
        Dim xreader As XmlDocument
        Dim xnodes As XmlNodeList
        Dim xnode As XmlNode
        Dim xroot As XmlNode
        Dim i As Integer
        Try
            'open the config file
            xreader = New XmlDocument()
            xreader.Load(mFileName)

            'find the items under that parent name
            xnodes = xreader.SelectNodes("/configuration/" & parent)

            'start these puppies as nothing
            xnode = Nothing

            ' Only the first node whose text matches is removed. If nothing matches, the file is
            ' still rewritten unchanged.
            If Not xnodes.Item(0) Is Nothing Then
                For i = 0 To xnodes.Count - 1
                    'loop until you find the matching value
                    xnode = xnodes.Item(i)
                    If xnode.InnerText = value Then
                        Exit For
                    Else
                        xnode = Nothing
                    End If
                Next
            End If

            'delete the chosen item from the parent
            If Not xnode Is Nothing Then
                xroot = xreader.DocumentElement.SelectSingleNode("/configuration")
                If Not xroot Is Nothing Then
                    ' Only direct children of the root can be removed. A deeper path in parent
                    ' makes RemoveChild throw, which is reported below.
                    xroot.RemoveChild(xnode)
                End If
            End If

            'saves the changes
            xreader.Save(mFileName)

        Catch ex As Exception
            MsgBox("RemoveItem: " & ex.Message)
            clsShared.Log("RemoveItem: " & ex.Message, True)
        End Try

    End Sub

    Public Sub RemoveLikeItems(ByVal nodelikeName As String)
        'Remove every child of the root node
        'whose name contains the given text
        Dim xreader As XmlDocument
        Dim xparent As XmlNode
        Dim xnodes As XmlNodeList
        Dim i As Integer

        Try
            'Open the config file
            xreader = New XmlDocument()
            xreader.Load(mFileName)

            'get parent
            xparent = xreader.DocumentElement.SelectSingleNode("/configuration")

            If Not xparent Is Nothing Then
                xnodes = xparent.ChildNodes

                If Not xnodes.Item(0) Is Nothing Then
                    For i = 0 To xnodes.Count - 1
                        'check each node for a matching name
                        If Not xnodes.Item(i) Is Nothing Then
                            ' This is a case-sensitive substring test on the node name. An empty
                            ' nodelikeName matches every child, and names of text or comment nodes
                            ' such as "#text" are tested too.
                            If xnodes.Item(i).Name.IndexOf(nodelikeName) >= 0 Then
                                xparent.RemoveChild(xnodes.Item(i))
                                ' ChildNodes is live, so removing a node shifts the later ones
                                ' down. Stepping back re-checks the same index.
                                i = i - 1
                            End If
                        End If
                    Next
                End If
            End If

            'saves the changes
            xreader.Save(mFileName)

        Catch ex As Exception
            MsgBox("Remove Like Item: " & ex.Message)
            clsShared.Log("Remove Like Item: " & ex.Message, True)
        End Try

    End Sub

    Public Sub SaveSingleItem(ByVal parent As String, ByVal value As String)
        'Save the inner text of a parent node
        'that has no children.
        Dim newNode As XmlNode
        Dim xdoc As XmlDocument
        Dim croot As XmlNode

        Try
            'open the configuration file
            xdoc = New XmlDocument
            xdoc.Load(mFileName)

            'is there anything on that level?
            newNode = xdoc.DocumentElement.SelectSingleNode("/configuration/" & parent)

            If Not newNode Is Nothing Then
                ' Only the first match is updated, and its existing children are replaced by the
                ' text.
                newNode.InnerText = value
            Else
                'if not get the root element
                croot = xdoc.DocumentElement.SelectSingleNode("/configuration")

                'create the node to be added
                newNode = xdoc.CreateElement(parent)

                'add the new text to the node
                newNode.InnerText = value

                'add the new element to the matching parent
                croot.AppendChild(newNode)
            End If

            'commit the changes
            xdoc.Save(mFileName)

        Catch ex As Exception
            MsgBox("SaveSingleItem: " & ex.Message)
            clsShared.Log("SaveSingleItem: " & ex.Message, True)
        End Try

    End Sub

    Public Sub SaveItems(ByVal parent As String, ByVal value As String)
        'Given the parent node, save this value
        'as a child node to the matching parent
        Dim newNode As XmlNode
        Dim xNodelist As XmlNodeList
        Dim xdoc As XmlDocument
        Dim croot As XmlNode
        Dim i As Integer

        Try
            'open the configuration file
            xdoc = New XmlDocument
            xdoc.Load(mFileName)

            'is there anything that matches on that level?
            xNodelist = xdoc.SelectNodes("/configuration/" & parent)
            If Not xNodelist.Item(0) Is Nothing Then
                'check for duplicates
                For i = 0 To xNodelist.Count - 1
                    newNode = xNodelist.Item(i)
                    ' The match is exact and case-sensitive. Returning here leaves the file
                    ' untouched.
                    If newNode.InnerText = value Then
                        'don't save duplicates
                        Return
                    End If
                Next
            End If

            'if there isn't a duplicate then save the item
            'create the node to be added
            newNode = xdoc.CreateElement(parent)

            'add the new text to the node
            newNode.InnerText = value

            'add the new element to the matching parent
            croot = xdoc.DocumentElement.SelectSingleNode("/configuration")
            ' New entries go after every existing child, so GetItems returns them in insertion
            ' order.
            croot.AppendChild(newNode)

            'commit the changes
            xdoc.Save(mFileName)

        Catch ex As Exception
            MsgBox("SaveItems: " & ex.Message)
            clsShared.Log("SaveItems: " & ex.Message, True)
        End Try
    End Sub

End Class
