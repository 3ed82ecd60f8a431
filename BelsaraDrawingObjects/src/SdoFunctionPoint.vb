' Describes one function point: its kind, location, height, page-link flag, note and an arbitrary
' tag. The XML constructor fills the fields through LoadXml, and AppendXml writes them with the
' XmlTools helpers. Tag is kept in memory only, since AppendXml writes every field except it.
Option Explicit On
Option Strict On

Imports System.Xml
Imports Belsara.DrawingObjects.Utilitys.XmlTools

''' <summary>機能点を定義します。</summary>
<Serializable()> _
Partial Public Structure SdoFunctionPoint
  ''' <summary>タイプ</summary>
  Public Type As SdoFunctionPointTypes
  ''' <summary>位置</summary>
  Public Location As SdoPoint
  ''' <summary>高さ</summary>
  Public Height As Double
  ''' <summary>ページリンク状態</summary>
  Public PageLink As Boolean
  ''' <summary>ノートデータ</summary>
  Public Note As String
  ''' <summary>Tagデータ</summary>
  Public Tag As Object

  ''' <summary>新しい機能点インスタンスを設定します。</summary>
  ''' <param name="Type">タイプ</param>
  ''' <param name="location">位置</param>
  ''' <remarks>高さはゼロ、ページリンク状態で初期化されます。</remarks>
  Public Sub New(ByVal Type As SdoFunctionPointTypes, ByVal location As SdoPoint)
    ' Delegates to the full constructor with height 0, pageLink False, an empty note and no tag.
    Me.New(Type, location, 0, False, "", Nothing)
  End Sub

  ''' <summary>新しい機能点インスタンスを設定します。</summary>
  ''' <param name="type">タイプ</param>
  ''' <param name="location">位置</param>
  ''' <param name="height">高さ</param>
  ''' <param name="pageLink">ページリンク状態</param>
  ''' <param name="note">ノート</param>
  ''' <param name="tag">Tagデータ</param>
  Public Sub New(ByVal type As SdoFunctionPointTypes, ByVal location As SdoPoint, ByVal height As Double, ByVal pageLink As Boolean, ByVal note As String, ByVal tag As Object)
    Me.Type = type
    Me.Location = location
    Me.Height = height
    Me.PageLink = pageLink
    Me.Note = note
    Me.Tag = tag
  End Sub

  ''' <summary>新しい機能点インスタンスを生成します。</summary>
  ''' <param name="parent">対象XMLエレメント</param>
  ''' <param name="provider">取り込み時の変換方法を指定するプロバイダ</param>
  Public Sub New(ByVal parent As XmlElement, ByVal provider As IFormatProvider)
    ' The fields are filled by LoadXml from parent, with provider governing value conversion.
    LoadXml(parent, provider)
  End Sub

  ''' <summary>Xmlを追加します。</summary>
  ''' <param name="parent">対象XMLエレメント</param>
  Public Sub AppendXml(ByVal parent As XmlElement)
    ' Type is written as a byte, so an enum value outside 0 to 255 makes CByte raise
    ' OverflowException. Location goes into its own child element, while the other values become
    ' attributes of parent.
    AppendAttribute(parent, "Type", CByte(Type))
    Location.AppendXml(AppendElement(parent, "Location"))
    AppendAttribute(parent, "Height", Height)
    AppendAttribute(parent, "PageLink", PageLink)
    AppendAttribute(parent, "Note", Note)
  End Sub
End Structure
