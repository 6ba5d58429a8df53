Imports System.Xml

''' <summary>
''' Reads and writes the settings file. A path such as "Settings/PowerShell/ExVersions/version2"
''' names nested elements from the root down, and a key is an element under the last of them
''' that holds its value as text.
''' </summary>
Module XML

    ''' <summary>
    ''' Returns the text of the key under the path, or DefaultValue when the file, the path or the
    ''' key is missing. A key that is present but empty gives "".
    ''' </summary>
    Public Function Read_XML_Value(ByVal XMLFile As String, ByVal Path As String, ByVal Key As String, Optional ByVal DefaultValue As String = "") As String
        If Not IO.File.Exists(XMLFile) Then Return DefaultValue
        Dim doc As New XmlDocument
        doc.Load(XMLFile)
        Dim node As XmlNode = doc.SelectSingleNode(Path & "/" & Key)
        If node Is Nothing Then Return DefaultValue
        Return node.InnerText
    End Function

    ''' <summary>
    ''' Sets the key under the path to Value, creating the file, the elements of the path and the
    ''' key where they are missing.
    ''' </summary>
    Public Sub Write_XML_Value(ByVal XMLFile As String, ByVal Path As String, ByVal Key As String, ByVal Value As String)
        Dim doc As New XmlDocument
        If IO.File.Exists(XMLFile) Then doc.Load(XMLFile)
        Dim node As XmlNode = doc
        For Each strName As String In (Path & "/" & Key).Split("/"c)
            Dim child As XmlNode = node.SelectSingleNode(strName)
            If child Is Nothing Then child = node.AppendChild(doc.CreateElement(strName))
            node = child
        Next
        node.InnerText = Value
        doc.Save(XMLFile)
    End Sub

    ''' <summary>
    ''' Removes the element named by the path, with everything under it. A missing file or path
    ''' leaves the file as it is.
    ''' </summary>
    Public Sub Delete_Tree(ByVal XMLFile As String, ByVal Path As String)
        If Not IO.File.Exists(XMLFile) Then Exit Sub
        Dim doc As New XmlDocument
        doc.Load(XMLFile)
        Dim node As XmlNode = doc.SelectSingleNode(Path)
        If node Is Nothing Then Exit Sub
        node.ParentNode.RemoveChild(node)
        doc.Save(XMLFile)
    End Sub

End Module
