' Holds the settings saved with a document: subject name and note, cycle, gas type name and
' default block count, plus a Saved flag. Name, note and block count clear Saved when they change.
' Import copies all of these from another instance, while LoadXml and AppendXml move four of them
' through XML child values.
Namespace DocumentObjects

    '''<summary>Document保存対象プロパティ</summary>
    <Serializable()> Friend Class DocumentProperties
        Implements IDisposable

        Public Sub New(ByVal document As Document)
            MyBase.New()
            ' Initialize runs before the document is stored, so an override that reads document
            ' sees Nothing.
            Initialize()
            Me.document = document
        End Sub

#Region "Disposeルーチン"
        '''<summary>Dispose</summary>
        Public Overridable Sub Dispose()
            document = Nothing
        End Sub

        ''' <summary>
        ''' IDisposable.Dispose is routed to the overridable Dispose, so a subclass override also
        ''' runs for callers that use the interface.
        ''' </summary>
        Public Sub Dispose1() Implements System.IDisposable.Dispose
            Dispose()
        End Sub
#End Region

#Region " Public Method "

        '''<summary>擬ファイル初期化</summary>
        Public Overridable Sub Initialize()
            ' Only name and note are reset; cycle, gas type, block count and the Saved flag keep
            ' their values.
            _subjectName = ""
            _subjectNote = ""
        End Sub

        Public Overridable Property Saved() As Boolean
            Get
                Return _saved
            End Get
            Set(ByVal Value As Boolean)
                _saved = Value
            End Set
        End Property

        '''<summary>内容コピー</summary>
        Public Overridable Sub Import(ByVal item As DocumentProperties)
            ' Saved is copied as well, so the copy reports the same saved state as the source.
            _saved = item.Saved
            _subjectName = item.SubjectName
            _subjectNote = item.SubjectNote
            _cycle = item.Cycle
            _gasTypeName = item.GasTypeName
            _blockCount = item.DefaultBlockCount
        End Sub
        '''<summary>Xml設定読み込み</summary>
        Public Overridable Sub LoadXml(ByVal parent As System.Xml.XmlElement)
            _subjectName = Utilitys.XmlTools.GetValue(parent, "SubjectName")
            _subjectNote = Utilitys.XmlTools.GetValue(parent, "SubjectNote")
            ' The cycle is stored as the integer of the enum value, and Integer.Parse throws if
            ' that text is not numeric. The block count is not read here, so it keeps its current
            ' value.
            _cycle = CType(Integer.Parse(Utilitys.XmlTools.GetValue(parent, "Cycle")), CycleKeys)
            _gasTypeName = Utilitys.XmlTools.GetValue(parent, "GasTypeName")
        End Sub

        '''<summary>Xml設定保存</summary>
        Public Overridable Sub AppendXml(ByVal parent As System.Xml.XmlElement)
            Utilitys.XmlTools.AppendValue(parent, "SubjectName", _subjectName)
            Utilitys.XmlTools.AppendValue(parent, "SubjectNote", _subjectNote)
            ' Written as the enum's integer text, the same form LoadXml parses back.
            Utilitys.XmlTools.AppendValue(parent, "Cycle", CInt(_cycle).ToString())
            Utilitys.XmlTools.AppendValue(parent, "GasTypeName", _gasTypeName)
        End Sub

#End Region

#Region " Public Properties "

        '''<summary>請負名称</summary>
        Public Property SubjectName() As String
            Get
                Return _subjectName
            End Get
            Set(ByVal Value As String)
                ' Saved is cleared only on a real change; assigning the same text leaves it as is.
                If _subjectName <> Value Then
                    _subjectName = Value
                    _saved = False
                End If
            End Set
        End Property

        '''<summary>請負注釈</summary>
        Public Property SubjectNote() As String
            Get
                Return _subjectNote
            End Get
            Set(ByVal Value As String)
                If _subjectNote <> Value Then
                    _subjectNote = Value
                    _saved = False
                End If
            End Set
        End Property

        '''<summary>ブロック分割数規定値</summary>
        Public Property DefaultBlockCount() As Integer
            Get
                Return _blockCount
            End Get
            Set(ByVal Value As Integer)
                ' Example: from the default 10, setting 10 leaves Saved unchanged, while setting
                ' 12 clears it.
                If _blockCount <> Value Then
                    _blockCount = Value
                    _saved = False
                End If
            End Set
        End Property

        '''<summary>サイクル</summary>
        Public Property Cycle() As CycleKeys
            Get
                Return _cycle
            End Get
            Set(ByVal Value As CycleKeys)
                ' Unlike the name, note and block count setters, this setter and the GasTypeName
                ' setter leave Saved unchanged.
                _cycle = Value
            End Set
        End Property


        '''<summary>使用ガス</summary>
        Public Property GasTypeName() As String
            Get
                Return _gasTypeName
            End Get
            Set(ByVal Value As String)
                _gasTypeName = Value
            End Set
        End Property

#End Region

#Region "Private Declarations"
        'サイクル変更時
        Public Event BuildUseTypeChanged As EventHandler
#End Region

#Region "Protected Declarations"
        <NonSerialized()> Protected document As Document = Nothing
#End Region

#Region "Condition Declarations"
        ''' <summary>
        ''' Starts True, so a fresh properties object counts as saved until a tracked setter changes
        ''' something.
        ''' </summary>
        Protected _saved As Boolean = True 'セーブ済
        Protected _subjectName As String = ""
        Protected _cycle As CycleKeys = CycleKeys.Hz50
        Protected _subjectNote As String = ""
        Protected _gasTypeName As String = ""
        Protected _blockCount As Integer = 10
        Public Property ManagerMode As Boolean = False
#End Region

    End Class

End Namespace
