' Loads and saves XmlDocument files and maps typed values to and from child elements and
' attributes. LoadXml and SaveXml catch every exception, show its message with the file path in an
' error MessageBox, and return Nothing or False instead of throwing. Each Append overload that
' takes a value skips writing when the value equals its type's default (zero, False, Nothing or
' empty string, Date.MinValue, ARGB 0, Nothing image), unless alwaysAppend is True. The typed Get
' wrappers return that same default when the element or attribute is missing, so an omitted value
' reads back unchanged. Lookups by name use the first matching child element, and numeric, date
' and color text goes through ConvertValue.
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml

Namespace Utilitys

    ''' <summary>
    ''' Xmlドキュメントの原子単位の保存読み込み機能を提供するクラス。
    ''' </summary>
    Public Class XmlTools

        ''' <summary>
        ''' Starts every new document with a UTF-8 declaration and no standalone attribute.
        ''' XmlDocument.Save writes with the encoding named in that declaration, so files built from
        ''' this document come out as UTF-8.
        ''' </summary>
        Public Shared Function CreateXmlDocument() As XmlDocument
            Dim document As New XmlDocument()
            document.AppendChild(document.CreateXmlDeclaration("1.0", "UTF-8", Nothing))
            Return document
        End Function

        ''' <summary>
        ''' Tests writability by trying to open the file for writing, not by reading its attributes.
        ''' File.OpenWrite creates a file that does not exist, so for a new path in a writable
        ''' folder the result is False and the file exists afterwards.
        ''' </summary>
        Public Shared Function IsFileReadOnly(filePath As String) As Boolean

            ' Starts True so that any exception below, whether from a read-only attribute, denied
            ' access, a lock held by another process or a bad path, leaves the answer as
            ' read-only.
            Dim isReadOnly As Boolean = True

            Try
                Dim st As FileStream = File.OpenWrite(filePath)
                If st IsNot Nothing Then
                    ' The stream is closed at once; only whether it could be opened matters to the
                    ' result.
                    st.Close()
                    isReadOnly = False
                End If
            Catch
            End Try

            Return isReadOnly
        End Function

        ''' <summary>
        ''' 指定されたパスのファイルを読み込み、Xmlドキュメントを生成します。
        ''' ファイルが存在しない場合はNullを返します。
        ''' </summary>
        ''' <remarks>例外が発生した場合、ユーザーへの警告を表示し、Nullを返します。</remarks>
        Public Shared Function LoadXml(filePath As String) As XmlDocument

            Dim document As XmlDocument = Nothing

            ' A missing file returns Nothing without any message, while a file that exists but
            ' fails to load shows a message box first. Either way the caller sees Nothing.
            If File.Exists(filePath) Then
                document = New XmlDocument()
                ' With no resolver, XmlDocument does not fetch external DTDs or entities that the
                ' file refers to, so loading depends only on the file itself.
                document.XmlResolver = Nothing
                Try
                    document.Load(filePath)
                Catch ex As Exception
                    Dim message As String = ex.Message & _
                                            Environment.NewLine & Environment.NewLine & _
                                            "ファイル名: '" & filePath & "'"
                    ' MessageBox.Show is modal, so the calling thread waits here until the user
                    ' closes the dialog. The caption is Application.ProductName.
                    MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Drops the instance created above, so a failed load gives the caller the same
                    ' single Nothing check as a missing file.
                    document = Nothing
                End Try
            End If

            Return document
        End Function

        ''' <summary>
        ''' Xmlドキュメントを保存します。失敗した場合、ユーザーへの警告を表示し、Falseを返します。
        ''' </summary>
        ''' <returns>保存に成功した場合、Trueを返します。</returns>
        Public Shared Function SaveXml(document As XmlDocument, filePath As String) As Boolean
            ' Passes createFolder as False, so the target folder must already exist. If it does
            ' not, Save throws, the error is shown, and the result is False.
            Return SaveXml(document, filePath, False)
        End Function
        ''' <summary>
        ''' Wraps both folder creation and the save in one Try, so a failure at either step ends the
        ''' same way: a message box and False.
        ''' </summary>
        Public Shared Function SaveXml(document As XmlDocument, filePath As String, ByVal createFolder As Boolean) As Boolean
            Dim success As Boolean = True
            Try
                If createFolder = True Then
                    Dim folder As String = Path.GetDirectoryName(filePath)
                    If String.IsNullOrEmpty(folder) = False AndAlso Directory.Exists(folder) = False Then
                        ' CreateDirectory makes every missing level of the path in one call, so a
                        ' deep folder tree needs no loop.
                        Directory.CreateDirectory(folder)
                    End If
                End If
                ' Replaces any existing file at the path. The declaration added by
                ' CreateXmlDocument controls the output encoding.
                document.Save(filePath)
            Catch ex As Exception
                Dim message As String = ex.Message & _
                                        Environment.NewLine & Environment.NewLine & _
                                        "ファイル名: '" & filePath & "'"

                MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                success = False
            End Try
            Return success
        End Function

        ''' <summary>
        ''' 要素の子要素に指定された名前の要素が存在するかを返します。
        ''' </summary>
        ''' <param name="parent">親要素。</param>
        ''' <param name="name">子要素名。</param>
        ''' <returns>子要素に存在した場合、Trueを返します。</returns>
        Public Shared Function ContainsChildElement(parent As XmlElement, name As String) As Boolean
            ' Only element children are compared; comment, text and CDATA children are skipped.
            ' Insignificant whitespace is dropped on Load while
            ' PreserveWhitespace is False, its default, so indented files still read.
            For Each child As XmlNode In parent.ChildNodes
                ' Name is the qualified name, so an element written with a prefix such as p:Item
                ' only matches when the caller passes p:Item.
                If TypeOf child Is XmlElement AndAlso child.Name = name Then
                    Return True
                End If
            Next child
            Return False
        End Function

        ''' <summary>
        ''' 要素に指定された名前の属性が存在するかを返します。
        ''' </summary>
        ''' <param name="element">要素。</param>
        ''' <param name="name">属性名。</param>
        ''' <returns>存在した場合、Trueを返します。</returns>
        Public Shared Function ContainsAttribute(element As XmlElement, name As String) As Boolean
            ' Presence alone decides the result: an attribute written with an empty value still
            ' returns True.
            Return element.GetAttributeNode(name) IsNot Nothing
        End Function

        ''' <summary>
        ''' 要素の子要素に指定された名前の要素が存在すれば、その要素を返します。
        ''' </summary>
        ''' <param name="parent">親要素。</param>
        ''' <param name="name">子要素名。</param>
        ''' <returns>子要素に存在した場合、その要素を返します。</returns>
        Public Shared Function GetChildElement(parent As XmlElement, name As String) As XmlElement
            ' Same matching rule as ContainsChildElement; returns the first match, so later children
            ' with the same name are never seen.
            For Each child As XmlNode In parent.ChildNodes
                If TypeOf child Is XmlElement AndAlso child.Name = name Then
                    ' The TypeOf test above has already ruled out every other node type, so this
                    ' cast cannot fail.
                    Return DirectCast(child, XmlElement)
                End If
            Next child
            Return Nothing
        End Function


        ' 要素値を取得する処理
#Region "GetElementValue"

        ''' <summary>
        ''' 要素の子要素の第一階層に存在する指定された名前の子要素の値を取得します。
        ''' </summary>
        ''' <param name="parent">親要素。</param>
        ''' <param name="name">子要素名。</param>
        ''' <returns>存在した場合、その要素の値を返します。なかった場合、空の文字列を返します。</returns>
        Public Shared Function GetElementValueString(parent As XmlElement, name As String) As String
            ' A missing element and an element with no text both give String.Empty. Call
            ' ContainsChildElement first when the two cases must be told apart.
            Return GetElementValue(parent, name, String.Empty)
        End Function
        Public Shared Function GetElementValueByte(parent As XmlElement, name As String) As Byte
            ' The CByte cast chooses the Byte overload. A bare 0 is an Integer literal and would
            ' bind to the Int32 overload instead.
            Return GetElementValue(parent, name, CByte(0))
        End Function
        Public Shared Function GetElementValueShort(parent As XmlElement, name As String) As Int16
            Return GetElementValue(parent, name, CShort(0))
        End Function
        Public Shared Function GetElementValueInteger(parent As XmlElement, name As String) As Int32
            ' The literal 0 is an Integer, which selects the Int32 overload with 0 as the default.
            Return GetElementValue(parent, name, 0)
        End Function
        Public Shared Function GetElementValueSingle(parent As XmlElement, name As String, provider As IFormatProvider) As Single
            ' The F suffix selects the Single overload. The provider goes straight to ConvertValue
            ' and is used only when the element exists.
            Return GetElementValue(parent, name, 0.0F, provider)
        End Function
        Public Shared Function GetElementValueDouble(parent As XmlElement, name As String, provider As IFormatProvider) As Double
            ' The R suffix makes the literal a Double, which selects the Double overload.
            Return GetElementValue(parent, name, 0.0R, provider)
        End Function
        Public Shared Function GetElementValueDecimal(parent As XmlElement, name As String, provider As IFormatProvider) As Decimal
            Return GetElementValue(parent, name, Decimal.Zero, provider)
        End Function
        Public Shared Function GetElementValueBoolean(parent As XmlElement, name As String) As Boolean
            Return GetElementValue(parent, name, False)
        End Function
        Public Shared Function GetElementValueDate(parent As XmlElement, name As String, provider As IFormatProvider) As Date
            ' Date.MinValue is also the value that AppendElement leaves out, so a date that was
            ' never set reads back as Date.MinValue.
            Return GetElementValue(parent, name, Date.MinValue, provider)
        End Function
        Public Shared Function GetElementValueColor(parent As XmlElement, name As String) As Color
            ' Color.Empty has ARGB 0, the same value that AppendElement skips when writing, so a
            ' missing element and an empty color read back alike.
            Return GetElementValue(parent, name, Color.Empty)
        End Function
        Public Shared Function GetElementValueImage(parent As XmlElement, name As String) As Image
            Dim image As Image = Nothing
            ' Reuses the first-match rule, and the indexer below returns that same first element
            ' with this name.
            If ContainsChildElement(parent, name) Then
                Try
                    ' Any failure while decoding the text is swallowed, so corrupt image text and
                    ' a missing element both return Nothing.
                    image = XmlTextToImage(parent(name).InnerText)
                Catch
                End Try
            End If
            Return image
        End Function

        ''' <summary>
        ''' 要素の子要素の第一階層に存在する指定された名前の子要素の値を取得します。
        ''' </summary>
        ''' <param name="parent">親要素。</param>
        ''' <param name="name">子要素名。</param>
        ''' <param name="defaultValue">既定値。</param>
        ''' <returns>存在した場合、その要素の値を返します。なかった場合、既定値を返します。</returns>
        Public Shared Function GetElementValue(
            parent As XmlElement, name As String, defaultValue As String) As String

            Dim value As String = defaultValue
            If ContainsChildElement(parent, name) Then
                ' The indexer returns the first child element with this name. InnerText joins the
                ' text of all its descendants, so <V>1<b>2</b></V> gives "12".
                value = parent(name).InnerText
            End If
            Return value
        End Function
        Public Shared Function GetElementValue(
            parent As XmlElement, name As String, defaultValue As Byte) As Byte

            Dim value As Byte = defaultValue
            If ContainsChildElement(parent, name) Then
                ' The default applies only when the element is missing. An element that exists but
                ' holds no text still goes to ConvertValue.ToByte.
                value = ConvertValue.ToByte(parent(name).InnerText)
            End If
            Return value
        End Function
        Public Shared Function GetElementValue(
            parent As XmlElement, name As String, defaultValue As Int16) As Int16

            Dim value As Int16 = defaultValue
            If ContainsChildElement(parent, name) Then
                ' Follows the same pattern as the Byte overload: a missing element gives the
                ' default, and any other element's text goes to the converter.
                value = ConvertValue.ToShort(parent(name).InnerText)
            End If
            Return value
        End Function
        Public Shared Function GetElementValue(
            parent As XmlElement, name As String, defaultValue As Int32) As Int32

            Dim value As Int32 = defaultValue
            If ContainsChildElement(parent, name) Then
                ' The writer stores an Int32 with ToString, so 42 is read here as the text "42".
                value = ConvertValue.ToInt(parent(name).InnerText)
            End If
            Return value
        End Function
        Public Shared Function GetElementValue(
            parent As XmlElement, name As String, defaultValue As Single, provider As IFormatProvider) As Single

            Dim value As Single = defaultValue
            If ContainsChildElement(parent, name) Then
                ' The writer formats with the current culture, so a culture that uses a comma
                ' writes 1.5 as "1,5". The provider passed here must read that same layout.
                value = ConvertValue.ToSingle(parent(name).InnerText, provider)
            End If
            Return value
        End Function
        Public Shared Function GetElementValue(
            parent As XmlElement, name As String, defaultValue As Double, provider As IFormatProvider) As Double

            Dim value As Double = defaultValue
            If ContainsChildElement(parent, name) Then
                ' The provider matters here for the same reason as in the Single overload: it must
                ' match the culture that wrote the number.
                value = ConvertValue.ToDouble(parent(name).InnerText, provider)
            End If
            Return value
        End Function
        Public Shared Function GetElementValue(
            parent As XmlElement, name As String, defaultValue As Decimal, provider As IFormatProvider) As Decimal

            Dim value As Decimal = defaultValue
            If ContainsChildElement(parent, name) Then
                ' Decimal.ToString keeps trailing zeros, so 1.50 is stored as "1.50" and arrives
                ' here as that text.
                value = ConvertValue.ToDecimal(parent(name).InnerText, provider)
            End If
            Return value
        End Function
        Public Shared Function GetElementValue(
            parent As XmlElement, name As String, defaultValue As Boolean) As Boolean

            Dim value As Boolean = defaultValue
            If ContainsChildElement(parent, name) Then
                ' Boolean.ToString writes "True" or "False", and the writer skips False entirely,
                ' so an element present in a file this class wrote normally holds "True".
                value = ConvertValue.ToBool(parent(name).InnerText)
            End If
            Return value
        End Function
        Public Shared Function GetElementValue(
            parent As XmlElement, name As String, defaultValue As Date, provider As IFormatProvider) As Date

            Dim value As Date = defaultValue
            If ContainsChildElement(parent, name) Then
                ' In the writer's "yyyy/MM/dd HH:mm:ss" format, "/" and ":" become the current
                ' culture's date and time separators. The provider must accept that layout.
                value = ConvertValue.ToDate(parent(name).InnerText, provider)
            End If
            Return value
        End Function
        Public Shared Function GetElementValue(
            parent As XmlElement, name As String, defaultValue As Color) As Color

            Dim value As Color = defaultValue
            If ContainsChildElement(parent, name) Then
                ' Element colors are converted by ConvertValue.ToColor, while the attribute
                ' overload parses an integer itself and maps 0 to Color.Empty.
                value = ConvertValue.ToColor(parent(name).InnerText)
            End If
            Return value
        End Function

#End Region


        ' 属性値を取得する処理
#Region "属性値を取得する処理"


        ''' <summary>
        ''' 要素に指定された名前の属性が存在すれば、その属性の値を返します。なかった場合、空の文字列("")が返ります。
        ''' </summary>
        ''' <param name="parent">要素。</param>
        ''' <param name="name">属性名。</param>
        ''' <returns>存在した場合、その属性の値を返します。</returns>
        Public Shared Function GetAttributeValueString(parent As XmlElement, name As String) As String
            ' An attribute that exists with an empty value also gives String.Empty. Use
            ' ContainsAttribute to tell the two cases apart.
            Return GetAttributeValue(parent, name, String.Empty)
        End Function
        Public Shared Function GetAttributeValueByte(parent As XmlElement, name As String) As Byte
            ' The cast selects the Byte overload for the same reason as in GetElementValueByte.
            Return GetAttributeValue(parent, name, CByte(0))
        End Function
        Public Shared Function GetAttributeValueShort(parent As XmlElement, name As String) As Short
            Return GetAttributeValue(parent, name, CShort(0))
        End Function
        Public Shared Function GetAttributeValueInteger(parent As XmlElement, name As String) As Integer
            Return GetAttributeValue(parent, name, 0)
        End Function
        Public Shared Function GetAttributeValueSingle(parent As XmlElement, name As String, provider As IFormatProvider) As Single
            Return GetAttributeValue(parent, name, 0.0F, provider)
        End Function
        Public Shared Function GetAttributeValueDouble(parent As XmlElement, name As String, provider As IFormatProvider) As Double
            Return GetAttributeValue(parent, name, 0.0R, provider)
        End Function
        Public Shared Function GetAttributeValueDecimal(parent As XmlElement, name As String, provider As IFormatProvider) As Decimal
            Return GetAttributeValue(parent, name, Decimal.Zero, provider)
        End Function
        Public Shared Function GetAttributeValueBoolean(parent As XmlElement, name As String) As Boolean
            Return GetAttributeValue(parent, name, False)
        End Function
        Public Shared Function GetAttributeValueDate(parent As XmlElement, name As String, provider As IFormatProvider) As Date
            Return GetAttributeValue(parent, name, Date.MinValue, provider)
        End Function
        Public Shared Function GetAttributeValueColor(parent As XmlElement, name As String) As Color
            Return GetAttributeValue(parent, name, Color.Empty)
        End Function

        ''' <summary>
        ''' 要素に指定された名前の属性が存在すれば、その属性の値を返します。なかった場合、既定値が返ります。
        ''' </summary>
        ''' <param name="element">要素。</param>
        ''' <param name="name">属性名。</param>
        ''' <param name="defaultValue">既定値。</param>
        ''' <returns>存在した場合、その属性の値を返します。なかった場合、既定値を返します。</returns>
        Public Shared Function GetAttributeValue(
             element As XmlElement, name As String, defaultValue As String) As String

            Dim value As String = defaultValue
            ' GetAttributeNode returns Nothing only when the attribute is missing. An attribute
            ' that exists with an empty value still reaches the converter below.
            Dim attribute As XmlAttribute = element.GetAttributeNode(name)
            If attribute IsNot Nothing Then
                value = attribute.Value
            End If
            Return value
        End Function
        Public Shared Function GetAttributeValue(
             element As XmlElement, name As String, defaultValue As Byte) As Byte

            Dim value As Byte = defaultValue
            Dim attribute As XmlAttribute = element.GetAttributeNode(name)
            If attribute IsNot Nothing Then
                value = ConvertValue.ToByte(attribute.Value)
            End If
            Return value
        End Function
        Public Shared Function GetAttributeValue(
             element As XmlElement, name As String, defaultValue As Int16) As Int16

            Dim value As Int16 = defaultValue
            Dim attribute As XmlAttribute = element.GetAttributeNode(name)
            If attribute IsNot Nothing Then
                value = ConvertValue.ToShort(attribute.Value)
            End If
            Return value
        End Function
        Public Shared Function GetAttributeValue(
             element As XmlElement, name As String, defaultValue As Int32) As Int32

            Dim value As Int32 = defaultValue
            Dim attribute As XmlAttribute = element.GetAttributeNode(name)
            If attribute IsNot Nothing Then
                ' The writer stores an Int32 with ToString, so an attribute written from 42 holds
                ' the text "42".
                value = ConvertValue.ToInt(attribute.Value)
            End If
            Return value
        End Function
        Public Shared Function GetAttributeValue(
             element As XmlElement, name As String, defaultValue As Single, provider As IFormatProvider) As Single

            Dim value As Single = defaultValue
            Dim attribute As XmlAttribute = element.GetAttributeNode(name)
            If attribute IsNot Nothing Then
                ' Takes the provider for the same reason as the element overload: attribute text
                ' is written with the current culture.
                value = ConvertValue.ToSingle(attribute.Value, provider)
            End If
            Return value
        End Function
        Public Shared Function GetAttributeValue(
             element As XmlElement, name As String, defaultValue As Double, provider As IFormatProvider) As Double

            Dim value As Double = defaultValue
            Dim attribute As XmlAttribute = element.GetAttributeNode(name)
            If attribute IsNot Nothing Then
                value = ConvertValue.ToDouble(attribute.Value, provider)
            End If
            Return value
        End Function
        Public Shared Function GetAttributeValue(
             element As XmlElement, name As String, defaultValue As Decimal, provider As IFormatProvider) As Decimal

            Dim value As Decimal = defaultValue
            Dim attribute As XmlAttribute = element.GetAttributeNode(name)
            If attribute IsNot Nothing Then
                value = ConvertValue.ToDecimal(attribute.Value, provider)
            End If
            Return value
        End Function
        Public Shared Function GetAttributeValue(
             element As XmlElement, name As String, defaultValue As Boolean) As Boolean

            Dim value As Boolean = defaultValue
            Dim attribute As XmlAttribute = element.GetAttributeNode(name)
            If attribute IsNot Nothing Then
                ' Boolean.ToString writes "True" or "False", and the writer leaves out False.
                value = ConvertValue.ToBool(attribute.Value)
            End If
            Return value
        End Function
        Public Shared Function GetAttributeValue(
             element As XmlElement, name As String, defaultValue As Date, provider As IFormatProvider) As Date

            Dim value As Date = defaultValue
            Dim attribute As XmlAttribute = element.GetAttributeNode(name)
            If attribute IsNot Nothing Then
                ' Attribute dates use the same "yyyy/MM/dd HH:mm:ss" layout as element dates, with
                ' the culture's separators.
                value = ConvertValue.ToDate(attribute.Value, provider)
            End If
            Return value
        End Function
        Public Shared Function GetAttributeValue(
             element As XmlElement, name As String, defaultValue As Color) As Color

            Dim value As Color = defaultValue
            Dim attribute As XmlAttribute = element.GetAttributeNode(name)
            If attribute IsNot Nothing Then
                ' Reads back what the Color writer stores, which is ToArgb as a signed integer.
                ' Color.Red, for example, is written as -65536.
                Dim v As Int32 = ConvertValue.ToInt(attribute.Value)
                If v = 0 Then
                    ' Zero maps to Color.Empty rather than FromArgb(0), which keeps the round trip
                    ' with the writer: both Color.Empty and fully transparent black have ARGB 0
                    ' and are skipped when written.
                    value = Color.Empty
                Else
                    ' -65536 gives alpha 255, red 255, green 0 and blue 0. FromArgb returns an
                    ' unnamed color, so it holds the ARGB value but not the name of the color that
                    ' was written.
                    value = Color.FromArgb(v)
                End If
            End If
            Return value
        End Function


#End Region

        '要素の値を追加する処理

#Region "あてはまる要素に為ひな型要素を追加するメソッド群"

        ''' <summary>
        ''' 親要素の子要素として、指定された名前でひな型要素を追加します。
        ''' </summary>
        ''' <param name="parent">親要素。</param>
        ''' <param name="name">ひな形要素名。</param>
        ''' <returns>追加された子要素を返します。</returns>
        Public Shared Function AppendElement(parent As XmlElement, name As String) As XmlElement
            ' Builds the element from the parent's own document, so AppendChild accepts it. It has
            ' no namespace and is added after the existing children, so the order of calls is the
            ' order in the file.
            Dim child As XmlElement = parent.OwnerDocument.CreateElement(name)
            ' Calling this twice with one name adds two sibling elements. The readers above only
            ' ever see the first.
            parent.AppendChild(child)
            Return child
        End Function

        Public Shared Function AppendElement(parent As XmlElement, name As String, value As String) As XmlElement
            Return AppendElement(parent, name, value, False)
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As String, alwaysAppend As Boolean) As XmlElement
            Dim child As XmlElement = Nothing
            ' Nothing and "" are both skipped unless alwaysAppend is True. When an element is
            ' skipped the result is Nothing, so callers must check it before using it.
            If (value IsNot Nothing AndAlso value.Length <> 0) OrElse alwaysAppend Then
                child = AppendElement(parent, name)
                child.InnerText = value
            End If
            Return child
        End Function

        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Byte) As XmlElement
            Return AppendElement(parent, name, value, False)
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Byte, alwaysAppend As Boolean) As XmlElement
            Dim child As XmlElement = Nothing
            ' A value of 0 writes nothing and returns Nothing. Reading the file back then returns
            ' the default 0, so the value survives the round trip.
            If value <> 0 OrElse alwaysAppend Then
                child = AppendElement(parent, name)
                child.InnerText = value.ToString()
            End If
            Return child
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Int16) As XmlElement
            Return AppendElement(parent, name, value, False)
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Int16, alwaysAppend As Boolean) As XmlElement
            Dim child As XmlElement = Nothing
            ' Follows the same skip-on-zero rule as the Byte overload. A negative value such as -3
            ' is written as "-3".
            If value <> 0 OrElse alwaysAppend Then
                child = AppendElement(parent, name)
                child.InnerText = value.ToString()
            End If
            Return child
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Int32) As XmlElement
            Return AppendElement(parent, name, value, False)
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Int32, alwaysAppend As Boolean) As XmlElement
            Dim child As XmlElement = Nothing
            If value <> 0 OrElse alwaysAppend Then
                child = AppendElement(parent, name)
                child.InnerText = value.ToString()
            End If
            Return child
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Single) As XmlElement
            Return AppendElement(parent, name, value, False)
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Single, alwaysAppend As Boolean) As XmlElement
            Dim child As XmlElement = Nothing
            If value <> 0 OrElse alwaysAppend Then
                child = AppendElement(parent, name)
                ' ToString uses the current culture, which is why the Single readers take a
                ' provider.
                child.InnerText = value.ToString()
            End If
            Return child
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Double) As XmlElement
            Return AppendElement(parent, name, value, False)
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Double, alwaysAppend As Boolean) As XmlElement
            Dim child As XmlElement = Nothing
            If value <> 0 OrElse alwaysAppend Then
                child = AppendElement(parent, name)
                ' In a culture that uses a period, 2.5 is written as "2.5". Zero is omitted, and
                ' the reader's default 0 puts it back.
                child.InnerText = value.ToString()
            End If
            Return child
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Decimal) As XmlElement
            Return AppendElement(parent, name, value, False)
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Decimal, alwaysAppend As Boolean) As XmlElement
            Dim child As XmlElement = Nothing
            If value <> 0 OrElse alwaysAppend Then
                child = AppendElement(parent, name)
                ' Decimal text keeps its scale, so 2.50 is written as "2.50".
                child.InnerText = value.ToString()
            End If
            Return child
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Boolean) As XmlElement
            Return AppendElement(parent, name, value, False)
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Boolean, alwaysAppend As Boolean) As XmlElement
            Dim child As XmlElement = Nothing
            ' False is omitted, and the reader's default False restores it. True is written as
            ' "True".
            If value OrElse alwaysAppend Then
                child = AppendElement(parent, name)
                child.InnerText = value.ToString()
            End If
            Return child
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Date) As XmlElement
            Return AppendElement(parent, name, value, False)
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Date, alwaysAppend As Boolean) As XmlElement
            Dim child As XmlElement = Nothing
            ' For a Date, Nothing means the default value, Date.MinValue, so only that exact value
            ' is skipped.
            If value <> Nothing OrElse alwaysAppend Then
                child = AppendElement(parent, name)
                ' Writes a fixed 24-hour layout whose "/" and ":" come from the current culture,
                ' which is why the date readers take a provider.
                child.InnerText = value.ToString("yyyy/MM/dd HH:mm:ss")
            End If
            Return child
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Color) As XmlElement
            Return AppendElement(parent, name, value, False)
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Color, alwaysAppend As Boolean) As XmlElement
            Dim child As XmlElement = Nothing
            ' ToArgb is 0 for both Color.Empty and fully transparent black, so both are skipped,
            ' and both read back as Color.Empty through the attribute reader.
            If value.ToArgb() <> 0 OrElse alwaysAppend Then
                child = AppendElement(parent, name)
                ' Stores the signed ARGB integer, so opaque colors come out negative: Color.Red is
                ' written as "-65536".
                child.InnerText = value.ToArgb().ToString()
            End If
            Return child
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Image) As XmlElement
            Return AppendElement(parent, name, value, False)
        End Function
        Public Shared Function AppendElement(parent As XmlElement, name As String, value As Image, alwaysAppend As Boolean) As XmlElement
            Dim child As XmlElement = Nothing
            ' A Nothing image is skipped unless alwaysAppend is True. GetElementValueImage then
            ' returns Nothing for the missing element.
            If (value IsNot Nothing) OrElse alwaysAppend Then
                child = AppendElement(parent, name)
                child.InnerText = ImageToXmlText(value)
            End If
            Return child
        End Function

        ''' <summary>
        ''' ImageをxmlTextに変換する。
        ''' </summary>
        ''' <returns>xmlText。</returns>
        Public Shared Function ImageToXmlText(image As Image) As String
            Dim xmlText As String = Nothing
            ' ImageConverter is given the object returned by SerializeTools.Deserialize, and the
            ' Using block disposes that object once its bytes have been taken.
            Using clone As Image = CType(SerializeTools.Deserialize(SerializeTools.Serialize(image)), Image)
                Dim imageBytes() As Byte
                Dim ic As New ImageConverter()
                ' ImageConverter turns the Image into a Byte array, and ConvertValue.ToHexText
                ' then turns that array into the element's text.
                imageBytes = DirectCast(ic.ConvertTo(clone, GetType(Byte())), Byte())
                xmlText = ConvertValue.ToHexText(imageBytes)
            End Using
            Return xmlText
        End Function

        ''' <summary>
        ''' XmlTextをImageに変換する。
        ''' </summary>
        ''' <returns>Image。</returns>
        Public Shared Function XmlTextToImage(xmlText As String) As Image
            Dim ic As New ImageConverter()
            Dim image As Image = Nothing
            ' imageBytesでない場合はバイト列への変換で例外が発生するerror
            Try
                ' TryCast gives Nothing if the converter returns something other than an Image.
                ' Exceptions from ConvertValue.ToBytes or from decoding are swallowed, so bad text
                ' also gives Nothing.
                image = TryCast(ic.ConvertFrom(ConvertValue.ToBytes(xmlText)), Image)
            Catch
            End Try
            Return image
        End Function

        ''' <summary>
        ''' 子要素が属性か子要素を持つ場合に親要素の子要素に追加します。
        ''' </summary>
        ''' <param name="parent">親要素。</param>
        ''' <param name="child">子要素。</param>
        Public Shared Sub AppendElementIsChild(parent As XmlElement, child As XmlElement)
            ' Lets a caller build a child, fill it with AppendElement and AppendAttribute calls
            ' that skip default values, and attach it only if something was written. A child whose
            ' values were all defaults is left out. The child must come from the parent's
            ' document, or AppendChild throws.
            If child.Attributes.Count <> 0 OrElse child.ChildNodes.Count <> 0 Then
                parent.AppendChild(child)
            End If
        End Sub

#End Region

        ' 属性を追加するメソッド群
#Region "AppendAttribute"

        ''' <summary>
        ''' 要素に指定された名前の属性を追加します。
        ''' </summary>
        ''' <param name="element">要素。</param>
        ''' <param name="name">属性名。</param>
        ''' <returns>追加された属性を返します。</returns>
        Public Shared Function AppendAttribute(element As XmlElement, name As String) As XmlAttribute
            ' XmlAttributeCollection.Append replaces an attribute of the same name that already
            ' exists. Unlike AppendElement, calling this twice with one name leaves a single
            ' attribute holding the last value.
            Dim attribute As XmlAttribute = element.OwnerDocument.CreateAttribute(name)
            element.Attributes.Append(attribute)
            Return attribute
        End Function

        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As String) As XmlAttribute
            Return AppendAttribute(element, name, value, False)
        End Function
        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As String, alwaysAppend As Boolean) As XmlAttribute
            Dim attribute As XmlAttribute = Nothing
            ' Nothing and "" are skipped unless alwaysAppend is True, and the caller then gets
            ' Nothing instead of an attribute.
            If (value IsNot Nothing AndAlso value.Length <> 0) OrElse alwaysAppend Then
                attribute = AppendAttribute(element, name)
                attribute.Value = value
            End If
            Return attribute
        End Function

        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As Byte) As XmlAttribute
            Return AppendAttribute(element, name, value, False)
        End Function
        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As Byte, alwaysAppend As Boolean) As XmlAttribute
            Dim attribute As XmlAttribute = Nothing
            ' Zero writes nothing, and GetAttributeValueByte restores it as its default 0.
            If value <> 0 OrElse alwaysAppend Then
                attribute = AppendAttribute(element, name)
                attribute.Value = value.ToString()
            End If
            Return attribute
        End Function
        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As Int16) As XmlAttribute
            Return AppendAttribute(element, name, value, False)
        End Function
        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As Int16, alwaysAppend As Boolean) As XmlAttribute
            Dim attribute As XmlAttribute = Nothing
            If value <> 0 OrElse alwaysAppend Then
                attribute = AppendAttribute(element, name)
                attribute.Value = value.ToString()
            End If
            Return attribute
        End Function
        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As Int32) As XmlAttribute
            Return AppendAttribute(element, name, value, False)
        End Function
        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As Int32, alwaysAppend As Boolean) As XmlAttribute
            Dim attribute As XmlAttribute = Nothing
            ' Follows the same skip-on-zero rule. The value is written with Int32.ToString, so 42
            ' becomes "42".
            If value <> 0 OrElse alwaysAppend Then
                attribute = AppendAttribute(element, name)
                attribute.Value = value.ToString()
            End If
            Return attribute
        End Function
        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As Single) As XmlAttribute
            Return AppendAttribute(element, name, value, False)
        End Function
        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As Single, alwaysAppend As Boolean) As XmlAttribute
            Dim attribute As XmlAttribute = Nothing
            If value <> 0 OrElse alwaysAppend Then
                attribute = AppendAttribute(element, name)
                ' ToString uses the current culture, so the attribute readers need a provider that
                ' matches it.
                attribute.Value = value.ToString()
            End If
            Return attribute
        End Function
        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As Double) As XmlAttribute
            Return AppendAttribute(element, name, value, False)
        End Function
        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As Double, alwaysAppend As Boolean) As XmlAttribute
            Dim attribute As XmlAttribute = Nothing
            If value <> 0 OrElse alwaysAppend Then
                attribute = AppendAttribute(element, name)
                ' In a culture that uses a period, 0.25 is written as "0.25". A value of exactly 0
                ' is omitted.
                attribute.Value = value.ToString()
            End If
            Return attribute
        End Function
        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As Decimal) As XmlAttribute
            Return AppendAttribute(element, name, value, False)
        End Function
        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As Decimal, alwaysAppend As Boolean) As XmlAttribute
            Dim attribute As XmlAttribute = Nothing
            If value <> 0 OrElse alwaysAppend Then
                attribute = AppendAttribute(element, name)
                attribute.Value = value.ToString()
            End If
            Return attribute
        End Function
        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As Boolean) As XmlAttribute
            Return AppendAttribute(element, name, value, False)
        End Function
        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As Boolean, alwaysAppend As Boolean) As XmlAttribute
            Dim attribute As XmlAttribute = Nothing
            ' False writes nothing, and True is stored as "True".
            If value OrElse alwaysAppend Then
                attribute = AppendAttribute(element, name)
                attribute.Value = value.ToString()
            End If
            Return attribute
        End Function
        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As Date) As XmlAttribute
            Return AppendAttribute(element, name, value, False)
        End Function
        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As Date, alwaysAppend As Boolean) As XmlAttribute
            Dim attribute As XmlAttribute = Nothing
            ' Only Date.MinValue, the default Date, is skipped. Any other date is written in the
            ' fixed layout below.
            If value <> Nothing OrElse alwaysAppend Then
                attribute = AppendAttribute(element, name)
                attribute.Value = value.ToString("yyyy/MM/dd HH:mm:ss")
            End If
            Return attribute
        End Function
        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As Color) As XmlAttribute
            Return AppendAttribute(element, name, value, False)
        End Function
        Public Shared Function AppendAttribute(element As XmlElement, name As String, value As Color, alwaysAppend As Boolean) As XmlAttribute
            Dim attribute As XmlAttribute = Nothing
            ' Writes the signed ARGB integer, which GetAttributeValue for Color reads back,
            ' mapping 0 to Color.Empty.
            If value.ToArgb() <> 0 OrElse alwaysAppend Then
                attribute = AppendAttribute(element, name)
                attribute.Value = value.ToArgb().ToString()
            End If
            Return attribute
        End Function

#End Region

    End Class

End Namespace
