' Loads the program's fixed master data from an Access database, through the Jet OLE DB provider,
' into module-level fields that the rest of the program reads as shared, process-wide state. Load
' opens one connection and first reads the version row. It then passes that open connection to
' each Fixed* collection constructor and fills the tube-size, power-supply, default, limit,
' gas-type and remote-controller lookups through private readers. Finally it closes the connection
' and links outdoor and indoor units to their division objects in memory. Every field stays
' Nothing, and DataVersion stays empty, until Load has run; calling Load again assigns newly built
' collections to the same fields. FixedEEEValves and FixedHeaderJoints stream rows through a data
' reader, add one item per Key, and let each item copy its own columns in ReadField.
Imports Belsara.BaseCollections
Imports Belsara.FixedDataObjects
Imports Talvato.SpgGlobalModule
Imports System.Data.OleDb
Imports System.Reflection
Imports Belsara.ComponentModel
Imports Microsoft.VisualBasic

Namespace FixedDataObjects


#Region "固定データオブジェクトコレクション定義"

    <Serializable()> Friend Module FixedDatas

        ''' <summary>
        ''' Provider name placed into the connection string built by GetMasterDatabaseConnection, so
        ''' the database file has to be in a format this provider can open.
        ''' </summary>
        Public Const ProviderName As String = "Microsoft.Jet.OLEDB.4.0"
        ''' <summary>
        ''' File name only; GetMasterDatabaseConnection joins it under the MasterData folder beside
        ''' the executable, so the file must be present in that folder.
        ''' </summary>
        Public Const MaterDatabaseFileName As String = "spgdsmdt(japanese_Melbetec).mdb"

        '固定データオブジェクトコレクション宣言 
        Public OutdoorUnitDivisions As FixedOutdoorUnitDivisions
        ''' <summary>
        ''' Each of these collections is built in Load from the shared open connection. The units'
        ''' Division references are set only afterwards, in InitObjectRelations, so they exist only
        ''' once Load has finished.
        ''' </summary>
        Public OutdoorUnits As FixedOutdoorUnits
        Public IndoorUnitDivisons As FixedIndoorUnitDivisions
        Public IndoorUnits As FixedIndoorUnits
        Public IceThermalStorageUnits As FixedIceThermalStorageUnits
        Public Branches As FixedBranches
        Public HeaderJoints As FixedHeaderJoints
        Public Tubes As FixedTubes
        Public SolenoidValves As FixedSolenoidValves
        Public CompoundSolenoidValves As FixedCompoundSolenoidValves
        Public BallValves As FixedBallValves
        Public RAPValves As FixedRAPValves
        Public EEEValves As FixedEEEValves
        ''' <summary>
        ''' Filled by ReadGasTypes from the Key and Value columns in the table's Order sequence. A
        ''' repeated Key does not fail here; NameValueCollection joins its values under one name.
        ''' </summary>
        Public GasTypes As Collections.Specialized.NameValueCollection = Nothing
        ''' <summary>
        ''' Filled by ReadRemoteControllers from the Key and Name columns, with the same duplicate
        ''' behaviour as GasTypes.
        ''' </summary>
        Public RemoteControllers As Collections.Specialized.NameValueCollection = Nothing
        Public TubingSizePossibleRange As FixedTubingSizePossibleRange
        Public CleanlessPipingKits As FixedCleanlessPipingKits


        ''' <summary>
        ''' 配管サイズ(室外機-ブランチコレクション)を格納するコレクション
        ''' </summary>
        ''' <remarks></remarks>
        Public TubeSizeTable_OutdoorToBranch As SortedDictionary(Of Integer, FixedTubeSizeTableItem) = Nothing

        ''' <summary>
        ''' 配管サイズ(室外機-ヘッダージョイントコレクション)を格納するコレクション
        ''' </summary>
        ''' <remarks></remarks>
        Public TubeSizeTable_OutdoorToHeader As SortedDictionary(Of Integer, FixedTubeSizeTableItem) = Nothing

        ''' <summary>
        ''' 配管サイズ(ブランチ-ブランチコレクション)を格納するコレクション
        ''' </summary>
        ''' <remarks></remarks>
        Public TubeSizeTable_BranchToBranch As SortedDictionary(Of Integer, FixedTubeSizeTableItem) = Nothing

        ''' <summary>
        ''' 配管サイズ(ブランチ-ヘッダージョイントコレクション)を格納するコレクション
        ''' </summary>
        ''' <remarks></remarks>
        Public TubeSizeTable_BranchToHeader As SortedDictionary(Of Integer, FixedTubeSizeTableItem) = Nothing

        ''' <summary>
        ''' 配管サイズ(ブランチ-室内機コレクション)を格納するコレクション
        ''' </summary>
        ''' <remarks></remarks>
        Public TubeSizeTable_BranchToIndoor As SortedDictionary(Of Integer, FixedTubeSizeTableItem) = Nothing

        ''' <summary>
        ''' 配管サイズ(ブランチ-電磁弁)を格納するコレクション
        ''' </summary>
        ''' <remarks></remarks>
        Public TubeSizeTable_BranchToSolenoid As SortedDictionary(Of Integer, FixedTubeSizeTableItem) = Nothing

        ''' <summary>
        ''' 配管サイズ（ 電磁弁-室内機サイズテーブル)を格納するコレクション
        ''' </summary>
        ''' <remarks></remarks>
        Public TubeSizeTable_SolenoidToIndoor As SortedDictionary(Of Integer, FixedTubeSizeTableItem) = Nothing


        ''' <summary>
        ''' 配管サイズ(ブランチ-複合系統電磁弁)を格納するコレクション
        ''' </summary>
        ''' <remarks></remarks>
        Public TubeSizeTable_BranchToCompound As SortedDictionary(Of Integer, FixedTubeSizeTableItem) = Nothing

        ''' <summary>
        ''' 配管サイズ（幹線経路)を格納するコレクション
        ''' </summary>
        ''' <remarks></remarks>
        Public TubeSizeTable_MainTube As SortedDictionary(Of Integer, FixedTubeSizeTableItem) = Nothing


        ''' <summary>
        ''' 推奨電線サイズテーブルを格納するコレクション
        ''' </summary>
        ''' <remarks></remarks>
        Public PowerSupplyTable As SortedDictionary(Of String, FixedPowerSupplyTableItem) = Nothing


        ''' <summary>
        ''' 推奨電線サイズテーブルに関してPowerSupplyTableだけだと
        ''' 参照しにくい箇所があったので、
        ''' 断面積のみのコレクションを用意する。
        ''' </summary>
        ''' <remarks></remarks>
        Public PowerSupplyWireCrossSection As SortedDictionary(Of Integer, Double) = Nothing


        ''' <summary>
        ''' 最大圧縮機定格(Breaker MCA)値を格納するコレクション
        ''' </summary>
        ''' <remarks></remarks>
        Public PowerSupplyBreakerCompressorCapacity As SortedDictionary(Of Integer, Double) = Nothing

        ''' <summary>
        ''' 最大ブレーカーサイズ(Breaker Amps)値を格納するコレクション
        ''' </summary>
        ''' <remarks></remarks>
        Public PowerSupplyBreakerCapacity As SortedDictionary(Of Integer, FixedPowerSupplyBreakerCapacity) = Nothing


        ''' <summary>
        ''' 最大圧縮機定格(ELB MCA)値を格納するコレクション
        ''' </summary>
        ''' <remarks></remarks>
        Public PowerSupplyELBCompressorCapacity As SortedDictionary(Of Integer, Double) = Nothing

        ''' <summary>
        ''' 最大ELBサイズ(ELB Amps)を格納するコレクション
        ''' </summary>
        ''' <remarks></remarks>
        Public PowerSupplyELBCapacity As SortedDictionary(Of Integer, FixedPowerSupplyELBCapacity) = Nothing


        ''' <summary>
        ''' ELB漏れ電流(ELB Leak Current)値を格納するコレクション
        ''' </summary>
        ''' <remarks></remarks>
        Public PowerSupplyELBLeakCurrent As SortedDictionary(Of Integer, FixedPowerSupplyELBLeakCurrent) = Nothing


        ''' <summary>
        ''' Keyed by the enum cast from each row's integer Key. Values stay as text with every "."
        ''' already turned into the load-time culture's decimal separator: under a culture using a
        ''' comma, a stored 2.5 reads as 2,5.
        ''' </summary>
        Public DefaultValues As Dictionary(Of DefaultValueKeys, String) = Nothing
        ''' <summary>
        ''' Same shape and separator handling as DefaultValues, filled by ReadLimitValues from the
        ''' Limit Value table.
        ''' </summary>
        Public LimitValues As Dictionary(Of LimitValueKeys, String) = Nothing
        ''' <summary>
        ''' MasterVersion column of the first Version row, as text; empty until Load runs.
        ''' </summary>
        Public DataVersion As String = ""

        ''' <summary>
        ''' マスタデータに対する接続情報を取得します。
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>
        ''' 読み取り専用の接続です。
        ''' </remarks>
        Function GetMasterDatabaseConnection() As OleDbConnection

            ' The path is rooted at the executable's folder rather than the current directory, so
            ' it resolves the same way however the program is started.
            Dim _dataSource As String = Application.StartupPath & "\MasterData\" & MaterDatabaseFileName

            ' The connection is returned closed. Load opens it, and every reader and collection
            ' constructor below expects it already open.
            Dim _dbcon As New OleDbConnection( _
                                                "Provider=" & ProviderName _
                                                & ";Data Source=" & _
                                                _dataSource & ";")

            Return _dbcon

        End Function


        ''' <summary>
        ''' マスターデータをロードします。
        ''' </summary>
        ''' <remarks></remarks>
        Sub Load()

            ' One connection serves every table read below, so all loaders run while it stays
            ' open.
            Dim _dbcon As OleDbConnection = GetMasterDatabaseConnection()

            '接続オープン
            _dbcon.Open()

            Dim DataAdapter As OleDbDataAdapter
            Dim sql As String

            Dim dr As DataRow
            Dim dataset As DataSet

            ' Version is read before anything else. Only the first row is used, and an empty
            ' Version table makes Rows(0) throw, which stops the load before any collection is
            ' built.
            sql = "SELECT * FROM [Version]"
            DataAdapter = New OleDbDataAdapter(sql, _dbcon)
            dataset = New DataSet
            DataAdapter.Fill(dataset)
            Dim dt As DataTable = dataset.Tables(0)

            dr = dt.Rows(0)
            DataVersion = dr("MasterVersion").ToString


            ' The collections are constructed in this order over the shared connection.
            ' InitObjectRelations below relies on OutdoorUnitDivisions, OutdoorUnits,
            ' IndoorUnitDivisons and IndoorUnits all having been filled here.
            OutdoorUnitDivisions = New FixedOutdoorUnitDivisions(_dbcon)
            OutdoorUnits = New FixedOutdoorUnits(_dbcon)
            IndoorUnitDivisons = New FixedIndoorUnitDivisions(_dbcon)
            IndoorUnits = New FixedIndoorUnits(_dbcon)
            Tubes = New FixedTubes(_dbcon)
            Branches = New FixedBranches(_dbcon)
            HeaderJoints = New FixedHeaderJoints(_dbcon)
            SolenoidValves = New FixedSolenoidValves(_dbcon)
            BallValves = New FixedBallValves(_dbcon)
            RAPValves = New FixedRAPValves(_dbcon)
            EEEValves = New FixedEEEValves(_dbcon)
            TubingSizePossibleRange = New FixedTubingSizePossibleRange(_dbcon)
            IceThermalStorageUnits = New FixedIceThermalStorageUnits(_dbcon)
            CompoundSolenoidValves = New FixedCompoundSolenoidValves(_dbcon)
            ' GasTypes and RemoteControllers are filled by readers in this module rather than by a
            ' collection class, and they replace any earlier instances.
            ReadGasTypes(_dbcon)
            CleanlessPipingKits = New FixedCleanlessPipingKits(_dbcon)
            ReadRemoteControllers(_dbcon)
            'データのロード
            ReadTubeSizeTables(_dbcon)
            ' Default and limit values are converted using the current thread culture, so the
            ' culture must already be set when Load runs for the decimal separator to match later
            ' parsing.
            ReadDefaultValues(_dbcon)
            ReadLimitValues(_dbcon)

            ' The connection is closed before InitObjectRelations because linking units to
            ' divisions works only on the objects already loaded and needs no database access.
            _dbcon.Close()


            InitObjectRelations()

            ' The connection is disposed here, and no module field keeps a reference to it.
            _dbcon.Dispose()

        End Sub

#Region "物件ファイルI/O"

        ''' <summary>
        ''' 配管サイズテーブルをロードします。
        ''' </summary>
        ''' <param name="cn">DB接続情報(オープン済み)</param>
        ''' <remarks></remarks>
        Private Sub ReadTubeSizeTables(ByVal cn As OleDbConnection)

            'ブランチ～ブランチ
            TubeSizeTable_BranchToBranch = New SortedDictionary(Of Integer, FixedTubeSizeTableItem)
            ' Each table gets a new empty dictionary, which is then filled from the named table.
            ' The names must match table names in the master database exactly, because they are
            ' placed between brackets in the SQL.
            ReadTubeSizeTableSub(cn, TubeSizeTable_BranchToBranch, "Size Branch to Branch")

            '室外機～ブランチ
            TubeSizeTable_OutdoorToBranch = New SortedDictionary(Of Integer, FixedTubeSizeTableItem)
            ReadTubeSizeTableSub(cn, TubeSizeTable_OutdoorToBranch, "Size Outdoor to Branch")

            '室外機～ヘッダー
            TubeSizeTable_OutdoorToHeader = New SortedDictionary(Of Integer, FixedTubeSizeTableItem)
            ReadTubeSizeTableSub(cn, TubeSizeTable_OutdoorToHeader, "Size Outdoor to Header")

            'ブランチ～ヘッダー
            TubeSizeTable_BranchToHeader = New SortedDictionary(Of Integer, FixedTubeSizeTableItem)
            ReadTubeSizeTableSub(cn, TubeSizeTable_BranchToHeader, "Size Branch to Header")

            'ブランチ～室内機
            TubeSizeTable_BranchToIndoor = New SortedDictionary(Of Integer, FixedTubeSizeTableItem)
            ReadTubeSizeTableSub(cn, TubeSizeTable_BranchToIndoor, "Size Branch to Indoor")

            'ブランチ～1GSV
            TubeSizeTable_BranchToSolenoid = New SortedDictionary(Of Integer, FixedTubeSizeTableItem)
            ReadTubeSizeTableSub(cn, TubeSizeTable_BranchToSolenoid, "Size Branch to Solenoid")

            '2SGV～室内機
            TubeSizeTable_SolenoidToIndoor = New SortedDictionary(Of Integer, FixedTubeSizeTableItem)
            ReadTubeSizeTableSub(cn, TubeSizeTable_SolenoidToIndoor, "Size Solenoid to Indoor")

            '幹線経路
            TubeSizeTable_MainTube = New SortedDictionary(Of Integer, FixedTubeSizeTableItem)
            ReadTubeSizeTableSub(cn, TubeSizeTable_MainTube, "Size Main Tube")

            '複合系統電磁弁
            TubeSizeTable_BranchToCompound = New SortedDictionary(Of Integer, FixedTubeSizeTableItem)
            ReadTubeSizeTableSub(cn, TubeSizeTable_BranchToCompound, "Size Branch to Compound")

            '推奨電線サイズテーブル
            PowerSupplyTable = New SortedDictionary(Of String, FixedPowerSupplyTableItem)
            ' PowerSupplyTable is keyed by string, unlike the integer-keyed power-supply tables
            ' after it.
            ReadPowerSupplyTable(cn, PowerSupplyTable, "Wire Capacity")

            '断面積コレクション
            PowerSupplyWireCrossSection = New SortedDictionary(Of Integer, Double)
            ' Each remaining power-supply reader fills its own dictionary shape. Cross sections
            ' and compressor capacities are plain Key-to-Double pairs; ELB capacity, leak current
            ' and breaker capacity hold typed row objects.
            ReadPowerSupplyWireCrossSection(cn, PowerSupplyWireCrossSection, "Wire Size")

            '最大圧縮機定格設定用(ELB MCA)コレクション
            PowerSupplyELBCompressorCapacity = New SortedDictionary(Of Integer, Double)
            ReadPowerSupplyWireELBCompressorCapacity(cn, PowerSupplyELBCompressorCapacity, "ELB Compressor Capacity")

            '最大ELBサイズ設定(ELB Amps)コレクション
            PowerSupplyELBCapacity = New SortedDictionary(Of Integer, FixedPowerSupplyELBCapacity)
            ReadPowerSupplyWireELBCapacity(cn, PowerSupplyELBCapacity, "ELB Capacity")

            '漏れ電流設定用(ELB Leak Current)コレクション
            PowerSupplyELBLeakCurrent = New SortedDictionary(Of Integer, FixedPowerSupplyELBLeakCurrent)
            ReadPowerSupplyWireELBLeakCurrent(cn, PowerSupplyELBLeakCurrent, "ELB Leak Current")

            '最大ブレーカーサイズ(Breaker Amps)
            PowerSupplyBreakerCapacity = New SortedDictionary(Of Integer, FixedPowerSupplyBreakerCapacity)
            ReadPowerSupplyWireBreakerCapacity(cn, PowerSupplyBreakerCapacity, "Breaker Capacity")

            '最大圧縮機定格(Breaker MCA) 
            PowerSupplyBreakerCompressorCapacity = New SortedDictionary(Of Integer, Double)
            ReadPowerSupplyWireBreakerCompressorCapacity(cn, PowerSupplyBreakerCompressorCapacity, "Breaker Compressor Capacity")

        End Sub

        ''' <summary>
        ''' 指定テーブル名称の配管サイズマスタをDBよりロードします。
        ''' </summary>
        ''' <param name="cn">DB接続情報(オープン済み)</param>
        ''' <param name="dic">設定先コレクション</param>
        ''' <param name="tableName">読み取り元テーブル名称</param>
        ''' <remarks></remarks>
        Private Sub ReadTubeSizeTableSub(ByVal cn As OleDbConnection, _
                                                                                ByVal dic As SortedDictionary(Of Integer, FixedTubeSizeTableItem), _
                                                                                ByVal tableName As String)

            ' Rows arrive sorted by TableKey, then Order descending. The SortedDictionary still
            ' enumerates in ascending composite-key order, whatever order the rows are inserted
            ' in.
            Dim da As OleDbDataAdapter = New OleDbDataAdapter("SELECT * FROM [" & tableName & "] ORDER BY [TableKey],[Order] DESC", cn)
            Dim ds As New DataSet
            da.Fill(ds)
            Dim dt As DataTable = ds.Tables(0)

            For Each row As DataRow In dt.Rows
                ' The item is built from the row and exposes the TableKey and Order values used
                ' for the dictionary key.
                Dim t As New FixedTubeSizeTableItem(row)
                ' Composite key = TableKey * 100 + Order; for example, TableKey 3 with Order 12
                ' gives 312. Keys stay unique only while Order is within 0 to 99. TableKey 3 with
                ' Order 112 gives 412, the same as TableKey 4 with Order 12, and Add throws
                ' ArgumentException on that duplicate, as on any repeated row.
                dic.Add( _
                              t.TableKey * 100 + t.Order, t _
                            )
            Next

        End Sub

        ''' <summary>
        ''' 推奨電線サイズマスターデータをDBよりロードします
        ''' </summary>
        ''' <param name="cn">DB接続情報(オープン済み)</param>
        ''' <param name="dic">設定先コレクション</param>
        ''' <remarks></remarks>
        Private Sub ReadPowerSupplyTable( _
                                                            ByVal cn As OleDbConnection, _
                                                            ByVal dic As SortedDictionary(Of String, FixedPowerSupplyTableItem), _
                                                            ByVal tableName As String)

            ' There is no ORDER BY here. Entries are ordered by the string Key under the default
            ' string comparer, so "10" sorts before "9".
            Dim da As OleDbDataAdapter = New OleDbDataAdapter("SELECT * FROM [" & tableName & "]", cn)
            Dim ds As New DataSet
            da.Fill(ds)
            Dim dt As DataTable = ds.Tables(0)

            For Each row As DataRow In dt.Rows
                Dim t As New FixedPowerSupplyTableItem(row)
                ' A repeated Key makes Add throw ArgumentException, which ends the rest of Load.
                dic.Add( _
                              t.Key, t _
                            )
            Next

        End Sub

        ''' <summary>
        ''' 推奨電線サイズコレクションをDBよりロードします
        ''' </summary>
        ''' <param name="cn">DB接続情報(オープン済み)</param>
        ''' <param name="dic">設定先コレクション</param>
        ''' <remarks></remarks>
        Private Sub ReadPowerSupplyWireCrossSection( _
                                                                        ByVal cn As OleDbConnection, _
                                                                        ByVal dic As SortedDictionary(Of Integer, Double), _
                                                                        ByVal tableName As String)

            ' ORDER BY Key fixes only the insertion order; the dictionary sorts by the integer key
            ' in any case.
            Dim da As OleDbDataAdapter = New OleDbDataAdapter("SELECT * FROM [" & tableName & "] ORDER BY Key", cn)
            Dim ds As New DataSet
            da.Fill(ds)
            Dim dt As DataTable = ds.Tables(0)

            For Each row As DataRow In dt.Rows
                ' CInt and CDbl throw on a DBNull Key or CrossSection, so every row needs both
                ' columns filled. CInt rounds a fractional key to the nearest even integer, so 2.5
                ' becomes 2.
                Dim k As Integer = CInt(row.Item("Key"))
                Dim v As Double = CDbl(row.Item("CrossSection"))
                ' A repeated key throws ArgumentException.
                dic.Add(k, v)
            Next

        End Sub

        ''' <summary>
        ''' 推奨電線サイズコレクションをDBよりロードします
        ''' </summary>
        ''' <param name="cn">DB接続情報(オープン済み)</param>
        ''' <param name="dic">設定先コレクション</param>
        ''' <remarks></remarks>
        Private Sub ReadPowerSupplyWireELBCompressorCapacity( _
                                                                        ByVal cn As OleDbConnection, _
                                                                        ByVal dic As SortedDictionary(Of Integer, Double), _
                                                                        ByVal tableName As String)

            ' Same layout as the cross-section reader but reads the Value column; the same null,
            ' rounding and duplicate rules apply.
            Dim da As OleDbDataAdapter = New OleDbDataAdapter("SELECT * FROM [" & tableName & "] ORDER BY Key", cn)
            Dim ds As New DataSet
            da.Fill(ds)
            Dim dt As DataTable = ds.Tables(0)

            For Each row As DataRow In dt.Rows
                Dim k As Integer = CInt(row.Item("Key"))
                Dim v As Double = CDbl(row.Item("Value"))
                dic.Add(k, v)
            Next

        End Sub

        ''' <summary>
        ''' 推奨電線サイズコレクションをDBよりロードします
        ''' </summary>
        ''' <param name="cn">DB接続情報(オープン済み)</param>
        ''' <param name="dic">設定先コレクション</param>
        ''' <remarks></remarks>
        Private Sub ReadPowerSupplyWireELBCapacity( _
                                                                        ByVal cn As OleDbConnection, _
                                                                        ByVal dic As SortedDictionary(Of Integer, FixedPowerSupplyELBCapacity), _
                                                                        ByVal tableName As String)

            Dim da As OleDbDataAdapter = New OleDbDataAdapter("SELECT * FROM [" & tableName & "] ORDER BY Key", cn)
            Dim ds As New DataSet
            da.Fill(ds)
            Dim dt As DataTable = ds.Tables(0)

            For Each row As DataRow In dt.Rows
                ' The dictionary key comes from the FixedPowerSupplyELBCapacity built from the
                ' row, so that item decides which column forms the key.
                Dim t As New FixedPowerSupplyELBCapacity(row)
                dic.Add( _
                            t.Key, t _
                        )
            Next

        End Sub

        ''' <summary>
        ''' 推奨電線サイズコレクションをDBよりロードします
        ''' </summary>
        ''' <param name="cn">DB接続情報(オープン済み)</param>
        ''' <param name="dic">設定先コレクション</param>
        ''' <remarks></remarks>
        Private Sub ReadPowerSupplyWireELBLeakCurrent( _
                                                                        ByVal cn As OleDbConnection, _
                                                                        ByVal dic As SortedDictionary(Of Integer, FixedPowerSupplyELBLeakCurrent), _
                                                                        ByVal tableName As String)

            ' Unordered query; the ordering comes only from the dictionary's integer keys.
            Dim da As OleDbDataAdapter = New OleDbDataAdapter("SELECT * FROM [" & tableName & "]", cn)
            Dim ds As New DataSet
            da.Fill(ds)
            Dim dt As DataTable = ds.Tables(0)

            For Each row As DataRow In dt.Rows
                ' A repeated item Key throws ArgumentException from Add.
                Dim t As New FixedPowerSupplyELBLeakCurrent(row)
                dic.Add( _
                            t.Key, t _
                        )
            Next

        End Sub

        ''' <summary>
        ''' 最大圧縮機定格値コレクションをDBよりロードします
        ''' </summary>
        ''' <param name="cn">DB接続情報(オープン済み)</param>
        ''' <param name="dic">設定先コレクション</param>
        ''' <remarks></remarks>
        Private Sub ReadPowerSupplyWireBreakerCompressorCapacity( _
                                                                        ByVal cn As OleDbConnection, _
                                                                        ByVal dic As SortedDictionary(Of Integer, Double), _
                                                                        ByVal tableName As String)

            ' Same Key/Value layout and conversion rules as the ELB compressor capacity reader,
            ' reading the Breaker Compressor Capacity table.
            Dim da As OleDbDataAdapter = New OleDbDataAdapter("SELECT * FROM [" & tableName & "] ORDER BY Key", cn)
            Dim ds As New DataSet
            da.Fill(ds)
            Dim dt As DataTable = ds.Tables(0)

            For Each row As DataRow In dt.Rows
                Dim k As Integer = CInt(row.Item("Key"))
                Dim v As Double = CDbl(row.Item("Value"))
                dic.Add(k, v)
            Next

        End Sub

        ''' <summary>
        ''' ブレーカーサイズ値コレクションをDBよりロードします
        ''' </summary>
        ''' <param name="cn">DB接続情報(オープン済み)</param>
        ''' <param name="dic">設定先コレクション</param>
        ''' <remarks></remarks>
        Private Sub ReadPowerSupplyWireBreakerCapacity( _
                                                                        ByVal cn As OleDbConnection, _
                                                                        ByVal dic As SortedDictionary(Of Integer, FixedPowerSupplyBreakerCapacity), _
                                                                        ByVal tableName As String)

            ' Unordered query; entries are sorted by the Key that each
            ' FixedPowerSupplyBreakerCapacity supplies.
            Dim da As OleDbDataAdapter = New OleDbDataAdapter("SELECT * FROM [" & tableName & "]", cn)
            Dim ds As New DataSet
            da.Fill(ds)
            Dim dt As DataTable = ds.Tables(0)

            For Each row As DataRow In dt.Rows
                Dim t As New FixedPowerSupplyBreakerCapacity(row)
                dic.Add( _
                              t.Key, t _
                            )
            Next

        End Sub

        ''' <summary>
        ''' 初期値設定値をDBよりロードします
        ''' </summary>
        ''' <param name="cn">DB接続情報(オープン済み)</param>
        ''' <remarks></remarks>
        Private Sub ReadDefaultValues( _
                                        ByVal cn As OleDbConnection)

            ' A new dictionary is created on each call, so values from an earlier load do not
            ' survive.
            DefaultValues = New Dictionary(Of DefaultValueKeys, String)

            'テーブルデータのロード
            Dim da As New OleDbDataAdapter("SELECT * FROM [Default Value] ORDER BY [Key]", cn)
            Dim ds As New DataSet
            da.Fill(ds)

            'データテーブルのロード
            Dim dt As DataTable = ds.Tables(0)

            ' The separator is taken from the culture at load time, not at use time. A later
            ' culture change leaves the stored strings in the old separator.
            Dim formatProvider As Globalization.NumberFormatInfo = Threading.Thread.CurrentThread.CurrentCulture.NumberFormat
            Dim value As String
            For Each row As DataRow In dt.Rows

                value = row("Value").ToString

                ' Only the "." character is swapped, in every value including non-numeric text.
                ' Under a comma culture, "0.8" becomes "0,8", and "A.B" would become "A,B" as
                ' well.
                If formatProvider.NumberDecimalSeparator <> "." Then

                    value = value.Replace(".", formatProvider.NumberDecimalSeparator)

                End If

                ' CType to the enum does not check that the integer is a defined member, so an
                ' unlisted key is still stored. A repeated key throws ArgumentException.
                DefaultValues.Add(CType(CInt(row("Key")), DefaultValueKeys), value)
            Next

        End Sub

        ''' <summary>
        ''' 制限値設定値をDBよりロードします
        ''' </summary>
        ''' <param name="cn">DB接続情報(オープン済み)</param>
        ''' <remarks></remarks>
        Private Sub ReadLimitValues( _
                                        ByVal cn As OleDbConnection)

            ' A new dictionary is created on each call, as in ReadDefaultValues.
            LimitValues = New Dictionary(Of LimitValueKeys, String)

            Dim da As New OleDbDataAdapter("SELECT * FROM [Limit Value] ORDER BY [Key]", cn)
            Dim ds As New DataSet
            da.Fill(ds)
            Dim dt As DataTable = ds.Tables(0)

            Dim formatProvider As Globalization.NumberFormatInfo = Threading.Thread.CurrentThread.CurrentCulture.NumberFormat
            Dim value As String

            For Each row As DataRow In dt.Rows
                value = row("Value").ToString

                ' Same "." replacement as ReadDefaultValues, applied to every value whatever its
                ' content.
                If formatProvider.NumberDecimalSeparator <> "." Then
                    value = value.Replace(".", formatProvider.NumberDecimalSeparator)
                End If

                ' An undefined enum value is stored unchecked, and a repeated key throws.
                LimitValues.Add(CType(CInt(row("Key")), LimitValueKeys), value)
            Next

        End Sub

        ''' <summary>
        ''' ガス種類のロード
        ''' </summary>
        ''' <param name="cn">DB接続情報(オープン済み)</param>
        ''' <remarks></remarks>
        Private Sub ReadGasTypes( _
                                        ByVal cn As OleDbConnection)

            GasTypes = New Collections.Specialized.NameValueCollection

            ' ORDER BY Order matters here because NameValueCollection keeps insertion order, so
            ' callers enumerating GasTypes see the table's Order sequence.
            Dim da As New OleDbDataAdapter("SELECT * FROM [Gas Type] ORDER BY [Order]", cn)
            Dim ds As New DataSet
            da.Fill(ds)
            Dim dt As DataTable = ds.Tables(0)


            For Each row As DataRow In dt.Rows

                ' ToString turns a DBNull Key or Value into an empty string instead of failing.
                GasTypes.Add(row("Key").ToString, row("Value").ToString)

            Next

        End Sub

        ''' <summary>
        ''' リモコン種類のロード
        ''' </summary>
        ''' <param name="cn">DB接続情報(オープン済み)</param>
        ''' <remarks></remarks>
        Private Sub ReadRemoteControllers( _
                                        ByVal cn As OleDbConnection)

            RemoteControllers = New Collections.Specialized.NameValueCollection

            ' Ordered by the Order column for the same reason as GasTypes.
            Dim da As New OleDbDataAdapter("SELECT * FROM [Remote Controller] ORDER BY [Order]", cn)
            Dim ds As New DataSet
            da.Fill(ds)
            Dim dt As DataTable = ds.Tables(0)

            For Each row As DataRow In dt.Rows

                ' Takes the Name column as the value, unlike ReadGasTypes, which takes Value.
                RemoteControllers.Add(row("Key").ToString, row("Name").ToString)

            Next

        End Sub

        ''' <summary>
        ''' 固定値コレクション同士の参照を設定します
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub InitObjectRelations()

            '室外機に区分設定
            Dim ou As FixedOutdoorUnit
            ' An outdoor unit whose DivisionKey has no matching division keeps its current
            ' Division and takes no part in the frequency merge.
            For Each ou In OutdoorUnits

                If OutdoorUnitDivisions.Contains(ou.DivisionKey) Then
                    ou.Division = OutdoorUnitDivisions.Item(ou.DivisionKey)

                    ' Merges unit FrequencyKeys into the shared division. A unit value of 0 is
                    ' ignored, a division value of 0 is treated as unset, and -1 marks divisions
                    ' whose units differ. With units keyed 1 and 1 the division ends at 1; with 1
                    ' and 2 it ends at -1, and later units never change -1 back.
                    If ou.FrequencyKey <> 0 Then

                        If ou.Division.FrequencyKey = 0 Then
                            ou.Division.FrequencyKey = ou.FrequencyKey

                        ElseIf ou.Division.FrequencyKey <> -1 Then

                            If ou.FrequencyKey <> ou.Division.FrequencyKey Then
                                ou.Division.FrequencyKey = -1
                            End If

                        End If

                    End If

                End If

            Next

            '室内機に区分設定
            Dim iu As FixedIndoorUnit
            ' Indoor units only receive their Division link; there is no frequency merge for them.
            For Each iu In IndoorUnits

                If IndoorUnitDivisons.Contains(iu.DivisionKey) Then
                    iu.Division = IndoorUnitDivisons.Item(iu.DivisionKey)
                End If

            Next

        End Sub

#End Region

    End Module

#End Region

#Region "内部テンプレートオブジェクト定義"

    ''' <summary>
    ''' Declares only a parameterless constructor over DataFixedKeyCollection, with itself as the
    ''' element type and Integer keys.
    ''' </summary>
    Friend Class FixedDataTemplate

        Inherits DataFixedKeyCollection(Of FixedDataTemplate, Integer)

#Region "初期化処理"

        Public Sub New()
            MyBase.New()

        End Sub

#End Region

    End Class

#End Region

#Region "EEEValve固定値クラス＆コレクション定義"

    ''' <summary>
    ''' FixedDataCollectionで管理する固定データアイテムクラス
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Friend Class FixedEEEValve
        Inherits DataFixedKeyObjectItemBase(Of FixedEEEValves, Integer, FixedEEEValve)

        Public GroupKey As Integer = 0
        Public Order As Integer = 0
        Public DivisionName As String = ""
        Public ModelName As String = ""
        ''ADD 2013/05/23 日本向け機能追加　CX9T(V1.0.0.9) START
        Public ReferKey1 As Integer = 0
        Public ReferKey2 As Integer = 0
        Public SGTypeBitFlg As Integer = 0
        Public BranchKey As Integer = 0
        ''ADD 2013/05/23 日本向け機能追加　CX9T(V1.0.0.9) END

#Region "レコードデータロード"

        ''' <summary>
        ''' Capacity stays 0 until ReadField assigns it from the Capacity column.
        ''' </summary>
        Public Capacity As Double = 0

#End Region

        ''' <summary>
        ''' The owner collection and key go to the base item class; FixedEEEValves.CreateItem calls
        ''' this constructor with itself as the owner.
        ''' </summary>
        Public Sub New(ByVal ownerCollection As FixedEEEValves, ByVal key As Integer)
            MyBase.New(ownerCollection, key)

        End Sub

        ''' <summary>
        ''' リーダのカレントレコード内容をアイテムにセットする
        ''' </summary>
        ''' <param name="dr"></param>
        ''' <remarks></remarks>
        Public Sub ReadField(ByVal dr As OleDbDataReader)

            ' _text is set with CStr, which throws on a DBNull ModelName, while the ModelName
            ' field below uses ToString, which would yield an empty string. Every row therefore
            ' needs ModelName filled, and Order likewise must be non-null for CInt.
            _text = CStr(dr("ModelName"))
            Order = CInt(dr("Order"))
            ' GroupKey and Capacity go through the ReadDBInteger and ReadDBDouble helpers rather
            ' than direct conversions.
            GroupKey = ReadDBInteger(dr, "GroupKey")
            DivisionName = dr("DivisionName").ToString
            ModelName = dr("ModelName").ToString
            Capacity = ReadDBDouble(dr, "Capacity")

        End Sub

    End Class


    Friend Class FixedEEEValves
        Inherits DataFixedKeyCollectionBase(Of FixedEEEValves, Integer, FixedEEEValve)

        ''' <summary>
        ''' Placed between brackets in the SELECT, which lets a table name containing a space be
        ''' used.
        ''' </summary>
        Const _tableName As String = "E_E_E Valve"     'テーブル名称

#Region "初期化処理"

        ''' <summary>
        ''' EEEValveテーブルのデータをロードします
        ''' </summary>
        ''' <param name="cn">Access接続情報(オープン済み)</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal cn As OleDbConnection)
            MyBase.New()

            ' Reads every row in table order through a forward-only reader on the caller's already
            ' open connection.
            Dim cm As OleDbCommand = New OleDbCommand("SELECT * FROM [" & _tableName & "]", cn)
            Dim dr As OleDbDataReader = cm.ExecuteReader

            'レコードの存在するフィールドの分だけ繰り返し
            Dim vek As FixedEEEValve
            ' For each row, Add receives the integer Key and returns the item, which then copies
            ' its fields from the same current row. ReadField must run before the next Read moves
            ' the reader on.
            While dr.Read()
                'レコード内容をコレクションにロード
                vek = Add(CInt(dr.Item("Key")))
                vek.ReadField(dr)
            End While
            ' The reader is closed here, before Load hands the same connection to the next loader.
            dr.Close()

        End Sub

#End Region

        ''' <summary>
        ''' Returns a new FixedEEEValve owned by this collection for the given key, typed As Object
        ''' to match the overridden base declaration.
        ''' </summary>
        Protected Overrides Function CreateItem(ByVal key As Integer) As Object

            Return New FixedEEEValve(Me, key)

        End Function

    End Class

#End Region

#Region "Header Joint固定値クラス＆コレクション定義"

    ''' <summary>
    ''' FixedDataCollectionで管理する固定データアイテムクラス
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Friend Class FixedHeaderJoint
        Inherits DataFixedKeyObjectItemBase(Of FixedHeaderJoints, Integer, FixedHeaderJoint)

        ''' <summary>
        ''' Filled from the GroupKey column, not from a GroupID column.
        ''' </summary>
        Public GroupID As Integer = 0                                        'グループＩＤ(単位ＩＤ)
        Public Order As Integer = 0                                                '表示順序
        Public DivisionName As String = ""
        Public ModelName As String = ""
        ''' <summary>
        ''' Both flag fields start as All and are overwritten in ReadField by integer columns cast
        ''' to the enums without any range check.
        ''' </summary>
        Public ErergyTypeBitFlg As EnergyTypes = EnergyTypes.All
        Public TubeTypeBitFlg As TubeTypes = TubeTypes.All
        Public Capacity As Double = 0
        Public OutdoorUnitCapacity As Double = 0

        ''' <summary>
        ''' メイン・ガスパイプ 口径範囲（式111)（r)
        ''' </summary>
        ''' <remarks></remarks>
        Public MaxGas As Double = 0
        Public MinGas As Double = 0

        ''' <summary>
        ''' メイン・リキッドパイプ 口径範囲（式111) (r)
        ''' </summary>
        ''' <remarks></remarks>
        Public MaxLiquid As Double = 0
        Public MinLiquid As Double = 0


        ''' <summary>
        ''' The owner and key go to the base item class; FixedHeaderJoints.CreateItem calls this
        ''' constructor with itself as the owner.
        ''' </summary>
        Public Sub New(ByVal ownerCollection As FixedHeaderJoints, ByVal key As Integer)
            MyBase.New(ownerCollection, key)

        End Sub

        ''' <summary>
        ''' リーダのカレントレコード内容をアイテムにセットする
        ''' </summary>
        ''' <param name="dr"></param>
        ''' <remarks></remarks>
        Public Sub ReadField(ByVal dr As OleDbDataReader)

            ' Same CStr-versus-ToString difference for ModelName as in FixedEEEValve, so a DBNull
            ' there throws. Order, GroupKey and both flag columns also go through CInt and must be
            ' non-null.
            _text = CStr(dr("ModelName"))
            Order = CInt(dr("Order"))
            GroupID = CInt(dr("GroupKey"))
            DivisionName = dr("DivisionName").ToString
            ModelName = dr("ModelName").ToString

            ' The column names read here must match the table exactly, including the
            ' ErergyTypeBitFlg spelling.
            ErergyTypeBitFlg = CType(CInt(dr("ErergyTypeBitFlg")), EnergyTypes)
            TubeTypeBitFlg = CType(CInt(dr("TubeTypeBitFlg")), TubeTypes)
            ' Capacity, OutdoorUnitCapacity and the four gas and liquid bounds are read through
            ' ReadDBDouble, not CDbl.
            Capacity = ReadDBDouble(dr, "Capacity")
            OutdoorUnitCapacity = ReadDBDouble(dr, "OutdoorUnitCapacity")
            'レコードデータロード
            MaxGas = ReadDBDouble(dr, "MaxGas")
            MinGas = ReadDBDouble(dr, "MinGas")
            MaxLiquid = ReadDBDouble(dr, "MaxLiquid")
            MinLiquid = ReadDBDouble(dr, "MinLiquid")

        End Sub

    End Class


    Friend Class FixedHeaderJoints
        Inherits DataFixedKeyCollectionBase(Of FixedHeaderJoints, Integer, FixedHeaderJoint)

        ''' <summary>
        ''' Placed between brackets in the SELECT because the name contains a space.
        ''' </summary>
        Const _tableName As String = "Header Joint"     'テーブル名称

#Region "初期化処理"

        ''' <summary>
        ''' Header Jointテーブルのデータをロードします
        ''' </summary>
        ''' <param name="cn">Access接続情報(オープン済み)</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal cn As OleDbConnection)
            MyBase.New()

            ' Same forward-only read of the whole table over the caller's open connection as
            ' FixedEEEValves.
            Dim cm As OleDbCommand = New OleDbCommand("SELECT * FROM [" & _tableName & "]", cn)
            Dim dr As OleDbDataReader = cm.ExecuteReader

            'レコードの存在するフィールドの分だけ繰り返し
            Dim vek As FixedHeaderJoint
            ' Add takes the row's integer Key and returns the item, which fills itself from the
            ' current row before the reader advances.
            While dr.Read()

                'レコード内容をコレクションにロード
                vek = Add(CInt(dr.Item("Key")))
                vek.ReadField(dr)
            End While
            ' The reader is closed before control returns to Load, which reuses the connection for
            ' the next loader.
            dr.Close()

        End Sub

#End Region

        ''' <summary>
        ''' Returns a new FixedHeaderJoint owned by this collection for the given key, typed As
        ''' Object to match the overridden base declaration.
        ''' </summary>
        Protected Overrides Function CreateItem(ByVal key As Integer) As Object

            Return New FixedHeaderJoint(Me, key)

        End Function

    End Class

#End Region

End Namespace
