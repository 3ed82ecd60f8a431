Option Strict Off
Option Explicit On

Imports System.Xml

''' <summary>
''' The settings file that AppConfig keeps (Program.config). A plain XML file:
''' &lt;configuration&gt;&lt;section name="..."&gt;&lt;key name="..." Value="..." X="..."/&gt;&lt;/section&gt;&lt;/configuration&gt;.
''' GetValue/SetValue read and write the Value attribute of a key; GetAttr/SetAttr any named
''' attribute of it. Changes reach the disk only on Save.
''' </summary>
Friend Class ConfigFile

    ''' <summary>
    ''' Lookups compare names exactly, so changing any of these names makes existing files stop
    ''' matching and their reads fall back to defaults.
    ''' </summary>
    Protected Const _rootName As String = "configuration"
    Protected Const _sectionName As String = "section"
    Protected Const _keyName As String = "key"
    Protected Const _nameAttr As String = "name"
    Protected Const _valueAttr As String = "Value"

    Protected _filePath As String = ""
    ''' <summary>
    ''' Every Get and Set works on this in-memory document; the disk is touched only in the
    ''' constructor and in Save.
    ''' </summary>
    Protected _document As XmlDocument = Nothing

    ''' <summary>
    ''' Loads the file when it exists and can be read; otherwise starts empty.
    ''' </summary>
    Public Sub New(ByVal filePath As String)
        _filePath = filePath
        _document = New XmlDocument()
        If IO.File.Exists(filePath) Then
            ' Only XmlException is caught: a malformed file starts over as an empty document,
            ' which a later Save writes over the old file, while I/O errors still propagate to the
            ' caller.
            Try
                _document.Load(filePath)
            Catch ex As XmlException
                _document = New XmlDocument()
            End Try
        End If
        ' Reached for a missing or malformed file; the root element added here lets FindSection
        ' use DocumentElement without a null check.
        If _document.DocumentElement Is Nothing Then
            _document.AppendChild(_document.CreateXmlDeclaration("1.0", "utf-8", Nothing))
            _document.AppendChild(_document.CreateElement(_rootName))
        End If
    End Sub

    Public ReadOnly Property FilePath() As String
        Get
            Return _filePath
        End Get
    End Property

    Public Function GetValue(ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
        Return GetAttr(section, key, _valueAttr, defaultValue)
    End Function

    Public Function GetValue(ByVal section As String, ByVal key As String, ByVal defaultValue As Boolean) As Boolean
        Dim value As Boolean
        ' TryParse accepts True and False in any letter case, which is what SetValue stores for a
        ' Boolean; text such as 1 or yes returns defaultValue.
        If Boolean.TryParse(GetAttr(section, key, _valueAttr, defaultValue.ToString), value) Then
            Return value
        End If
        Return defaultValue
    End Function

    ''' <summary>
    ''' Creates the section and key when missing; the value is stored as its ToString text.
    ''' </summary>
    Public Sub SetValue(ByVal section As String, ByVal key As String, ByVal value As Object)
        SetAttr(section, key, _valueAttr, value)
    End Sub

    Public Function GetAttr(ByVal section As String, ByVal key As String, ByVal attr As String, ByVal defaultValue As String) As String
        Dim keyElement As XmlElement = FindKey(section, key, False)
        ' An attribute that exists but is empty returns the empty string, not the default.
        If keyElement Is Nothing OrElse Not keyElement.HasAttribute(attr) Then
            Return defaultValue
        End If
        Return keyElement.GetAttribute(attr)
    End Function

    Public Function GetAttr(ByVal section As String, ByVal key As String, ByVal attr As String, ByVal defaultValue As Integer) As Integer
        Dim value As Integer
        ' Text such as 12 gives 12; an empty value or 1,000 fails TryParse and returns
        ' defaultValue.
        If Integer.TryParse(GetAttr(section, key, attr, defaultValue.ToString), value) Then
            Return value
        End If
        Return defaultValue
    End Function

    Public Sub SetAttr(ByVal section As String, ByVal key As String, ByVal attr As String, ByVal value As Object)
        ' A Nothing value is written as an empty attribute.
        FindKey(section, key, True).SetAttribute(attr, If(value Is Nothing, "", value.ToString))
    End Sub

    ''' <summary>
    ''' Removes a whole section with all its keys.
    ''' </summary>
    Public Sub DeleteKey(ByVal section As String)
        Dim sectionElement As XmlElement = FindSection(section, False)
        ' A missing section is ignored.
        If sectionElement IsNot Nothing Then
            _document.DocumentElement.RemoveChild(sectionElement)
        End If
    End Sub

    ''' <summary>
    ''' Writes the file, creating its folder when needed.
    ''' </summary>
    Public Sub Save()
        Dim folder As String = IO.Path.GetDirectoryName(_filePath)
        ' GetDirectoryName gives an empty string for a bare file name, so the file goes to the
        ' current directory and no folder is created.
        If folder.Length > 0 AndAlso Not IO.Directory.Exists(folder) Then
            IO.Directory.CreateDirectory(folder)
        End If
        _document.Save(_filePath)
    End Sub

    Protected Function FindSection(ByVal section As String, ByVal create As Boolean) As XmlElement
        For Each node As XmlNode In _document.DocumentElement.ChildNodes
            ' The first child element whose name attribute matches, case-sensitive, wins; element
            ' names are not checked, and later duplicates are never read.
            If TypeOf node Is XmlElement AndAlso DirectCast(node, XmlElement).GetAttribute(_nameAttr) = section Then
                Return DirectCast(node, XmlElement)
            End If
        Next
        ' With create False a lookup never changes the document.
        If Not create Then Return Nothing
        Dim sectionElement As XmlElement = _document.CreateElement(_sectionName)
        sectionElement.SetAttribute(_nameAttr, section)
        _document.DocumentElement.AppendChild(sectionElement)
        Return sectionElement
    End Function

    Protected Function FindKey(ByVal section As String, ByVal key As String, ByVal create As Boolean) As XmlElement
        Dim sectionElement As XmlElement = FindSection(section, create)
        ' Only reached with create False, since with True FindSection always returns an element.
        If sectionElement Is Nothing Then Return Nothing
        For Each node As XmlNode In sectionElement.ChildNodes
            If TypeOf node Is XmlElement AndAlso DirectCast(node, XmlElement).GetAttribute(_nameAttr) = key Then
                Return DirectCast(node, XmlElement)
            End If
        Next
        If Not create Then Return Nothing
        ' New keys are appended at the end of their section.
        Dim keyElement As XmlElement = _document.CreateElement(_keyName)
        keyElement.SetAttribute(_nameAttr, key)
        sectionElement.AppendChild(keyElement)
        Return keyElement
    End Function

End Class
