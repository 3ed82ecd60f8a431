' Helpers for building, reading and writing XmlDocument trees. LoadXml and SaveXml wrap file I/O
' and turn any exception into an error message box, returning Nothing or False instead of
' throwing. The read helpers look only at direct child elements or attributes and fall back to a
' default, which is an empty string unless one is given. The append helpers create nodes through
' the parent's OwnerDocument and skip creation when the value is Nothing or empty, returning
' Nothing. GetValue and AppendValue are attribute-based shorthands, so a value written by one
' reads back through the other, and an empty value round-trips as "".
Imports System.IO
Imports System.Xml

Namespace Utilitys

    Friend Module XmlTools

        ''' <summary>
        ''' The declaration is appended first so that it becomes the document's first child;
        ''' standalone is left out by passing Nothing.
        ''' </summary>
        Public Function CreateXmlDocument() As XmlDocument
            Dim retval As New XmlDocument
            retval.AppendChild(retval.CreateXmlDeclaration("1.0", "UTF-8", Nothing))
            Return retval
        End Function

        ''' <summary>
        ''' A missing file returns False instead of letting GetAttributes throw.
        ''' </summary>
        Public Function IsFileReadOnly(ByVal filePath As String) As Boolean
            If System.IO.File.Exists(filePath) = False Then Return False
            ' The And is a bitwise mask. ReadOnly|Archive (1|32 = 33) And 1 gives 1, which is
            ' True, while Archive alone (32) gives 0, which is False.
            If CType(System.IO.File.GetAttributes(filePath), FileAttributes) And FileAttributes.ReadOnly Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Returns Nothing in two cases: silently when the file is missing, and after a message box
        ''' when Load fails. Callers must check for Nothing.
        ''' </summary>
        Public Function LoadXml(ByVal filePath As String) As XmlDocument
            Dim ExceptionMessage As String
            Dim retval As XmlDocument

            retval = Nothing
            If System.IO.File.Exists(filePath) Then
                retval = New XmlDocument
                ' With no resolver, Load does not fetch external resources such as DTDs referenced
                ' by the file.
                retval.XmlResolver = Nothing
                Try
                    retval.Load(filePath)
                Catch ex As Exception
                    ExceptionMessage = ex.Message & System.Environment.NewLine & _
                                        System.Environment.NewLine & _
                                        "ファイル名: '" & filePath & "'"
                    MessageBox.Show(ExceptionMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Reset so that a half-loaded document is never returned.
                    retval = Nothing
                End Try
            End If

            Return retval
        End Function

        Public Function SaveXml(ByVal document As XmlDocument, ByVal filePath As String) As Boolean
            ' Does not create folders, so a missing directory makes Save throw, which is reported
            ' by message box and returns False.
            Return SaveXml(document, filePath, False)
        End Function

        Public Function SaveXml(ByVal document As XmlDocument, ByVal filePath As String, ByVal createFolder As Boolean) As Boolean
            Dim retval As Boolean
            Dim fldr As String
            Dim ExceptionMessage As String

            retval = True
            Try
                If createFolder Then
                    ' GetDirectoryName gives an empty result for a bare name such as "out.xml", so
                    ' no folder is created. For a path like C:\a\b\x.xml, CreateDirectory also
                    ' builds any missing parents.
                    fldr = Path.GetDirectoryName(filePath)
                    If String.IsNullOrEmpty(fldr) = False AndAlso Directory.Exists(fldr) = False Then Directory.CreateDirectory(fldr)
                End If
                ' Save creates the file or overwrites an existing one.
                document.Save(filePath)
            Catch ex As Exception
                ExceptionMessage = ex.Message & System.Environment.NewLine & _
                                    System.Environment.NewLine & _
                                    "ファイル名: '" & filePath & "'"
                MessageBox.Show(ExceptionMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                retval = False
            End Try
            Return retval
        End Function

        Public Function GetValue(ByVal parent As XmlElement, ByVal name As String) As String
            ' Reads an attribute, not element text; a missing attribute gives "".
            Return XmlTools.GetAttributeValue(parent, name)
        End Function

        Public Function AppendValue(ByVal parent As XmlElement, ByVal name As String, ByVal value As String) As XmlAttribute
            ' For a Nothing or empty value, nothing is written and Nothing is returned.
            Return XmlTools.AppendAttribute(parent, name, value)
        End Function

        ''' <summary>
        ''' The loop skips direct children that are not elements, such as comments or text.
        ''' Only direct children are searched, not deeper descendants.
        ''' </summary>
        Public Function ContainsChildElement(ByVal parent As XmlElement, ByVal name As String) As Boolean
            For Each elm As XmlNode In parent.ChildNodes
                ' Name is the qualified name, so "p:item" does not match "item".
                If TypeOf elm Is XmlElement AndAlso elm.Name = name Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Function ContainsAttribute(ByVal element As XmlElement, ByVal name As String) As Boolean
            ' An attribute that is present but empty still counts as present.
            If element.GetAttributeNode(name) Is Nothing Then Return False
            Return True
        End Function

        Public Function GetChildElement(ByVal parent As XmlElement, ByVal name As String) As XmlElement
            ' Returns the first match in document order, or Nothing when there is none.
            For Each elm As XmlNode In parent.ChildNodes
                If TypeOf elm Is XmlElement AndAlso elm.Name = name Then
                    Return DirectCast(elm, XmlElement)
                End If
            Next
            Return Nothing
        End Function

        Public Function GetElementInnerText(ByVal parent As XmlElement, ByVal name As String) As String
            Return XmlTools.GetElementInnerText(parent, name, "")
        End Function

        Public Function GetElementInnerText(ByVal parent As XmlElement, ByVal name As String, ByVal defaultInnerText As String) As String
            Dim retval As String

            retval = defaultInnerText
            ' An element that is present but empty returns "", not the default.
            If XmlTools.ContainsChildElement(parent, name) = True Then
                ' Item(name) returns the same first matching child that the check found. InnerText
                ' joins all descendant text, so <b>x<c>y</c></b> gives "xy".
                retval = parent.Item(name).InnerText
            End If
            Return retval
        End Function

        Public Function GetAttributeValue(ByVal element As XmlElement, ByVal name As String) As String
            Return XmlTools.GetAttributeValue(element, name, "")
        End Function

        Public Function GetAttributeValue(ByVal element As XmlElement, ByVal name As String, ByVal defaultValue As String) As String
            Dim retval As String

            retval = defaultValue
            Dim attr As XmlAttribute = element.GetAttributeNode(name)
            ' An attribute that is present but empty returns "", not the default.
            If attr IsNot Nothing Then
                retval = attr.Value
            End If
            Return retval
        End Function

        Public Function AppendElement(ByVal parent As XmlElement, ByVal name As String) As XmlElement
            Dim retval As XmlElement

            ' The node is created through OwnerDocument because a node from another document
            ' cannot be appended, and it is appended as the last child.
            retval = parent.OwnerDocument.CreateElement(name)
            parent.AppendChild(retval)
            Return retval
        End Function

        Public Function AppendElement(ByVal parent As XmlElement, ByVal name As String, ByVal innerText As String) As XmlElement
            Dim retval As XmlElement

            retval = Nothing
            ' Nothing or "" text adds no element and returns Nothing, so callers that chain on the
            ' result must check it.
            If (innerText IsNot Nothing) AndAlso (innerText.Length <> 0) Then
                retval = XmlTools.AppendElement(parent, name)
                retval.InnerText = innerText
            End If
            Return retval
        End Function

        Public Sub AppendElementIsChild(ByVal parent As XmlElement, ByVal child As XmlElement)
            ' An element with no attributes and no child nodes is dropped. As a result, a child
            ' built only with the value-skipping append helpers is not added if every value was
            ' empty.
            If 0 < child.Attributes.Count OrElse 0 < child.ChildNodes.Count Then
                parent.AppendChild(child)
            End If
        End Sub

        Public Function AppendAttribute(ByVal element As XmlElement, ByVal name As String) As XmlAttribute
            Dim retval As XmlAttribute

            retval = element.OwnerDocument.CreateAttribute(name)
            ' Attributes.Append replaces an existing attribute of the same name and moves it to
            ' the end.
            element.Attributes.Append(retval)
            Return retval
        End Function

        Public Function AppendAttribute(ByVal element As XmlElement, ByVal name As String, ByVal value As String) As XmlAttribute
            Dim retval As XmlAttribute

            retval = Nothing
            ' When the value is skipped, any existing attribute with this name is left as it was.
            If (value IsNot Nothing) AndAlso (value.Length <> 0) Then
                retval = XmlTools.AppendAttribute(element, name)
                retval.Value = value
            End If
            Return retval
        End Function

    End Module

End Namespace
