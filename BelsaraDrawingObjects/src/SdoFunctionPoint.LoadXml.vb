Option Explicit On
Option Strict On

Imports System.Xml
Imports Belsara.DrawingObjects.Utilitys.XmlTools

Partial Public Structure SdoFunctionPoint

  ''' <summary>AppendXml で書いた Xml を読み込みます。</summary>
  ''' <param name="parent">対象XMLエレメント</param>
  ''' <param name="provider">取り込み時の変換方法を指定するプロバイダ</param>
  Public Sub LoadXml(ByVal parent As XmlElement, ByVal provider As IFormatProvider)
    ' Type is stored as a byte attribute and cast straight to SdoFunctionPointTypes.
    Type = CType(GetAttributeValueByte(parent, "Type"), SdoFunctionPointTypes)
    ' Location alone comes from a child element rather than an attribute, and the SdoPoint
    ' constructor parses it with the same provider.
    Location = New SdoPoint(GetChildElement(parent, "Location"), provider)
    ' Only Height and Location use the provider for number parsing. The byte, Boolean and string
    ' reads do not.
    Height = GetAttributeValueDouble(parent, "Height", provider)
    PageLink = GetAttributeValueBoolean(parent, "PageLink")
    Note = GetAttributeValueString(parent, "Note")
  End Sub

End Structure
