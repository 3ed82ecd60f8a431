Imports Talvato

Namespace FixedDataObjects
    <Serializable()> _
    Friend Class FixedTube
        Inherits Belsara.BaseCollections.DataFixedKeyObjectItemBase(Of FixedTubes, Integer, FixedTube)


        Public Const MaxAddChargeCount As Integer = 5 'several types in queue with same tube number, per each capacity

        Public Const MaxSizeUpIndex As Integer = 6
        Public TubeType As SpgGlobalModule.TubeTypes = SpgGlobalModule.TubeTypes.Not_selected
        Public GasPipeSize As Decimal = 0
        Public LiquidPipeSize As Decimal = 0
        Public DischargePipeSize As Decimal = 0
        Public AddCharge(MaxAddChargeCount - 1) As Double
        ''' <summary>
        ''' Key of a following pipe if tube size up needed (pipe size overload).
        ''' </summary>
        ''' <remarks></remarks>
        Public SizeUpKey(MaxSizeUpIndex) As Integer
        Public SizeUpCoef As Decimal = 0

        Public Order As Integer
        ''' <summary>
        ''' The tube is referred to as "restricted" diameter pipe, however lack of piping check (in original system) for the sake of dependend pipes sake.
        ''' (in practice, diameter differences that can be listed by the same tube)
        ''' </summary>
        ''' <param name="ownerCollection">Being contained in ownerCollection, the tube refer to FixedTubes.Find function as for finding its right pipe size</param>
        ''' <param name="key"> index of data list </param>
        ''' <remarks>Collection member must refer to its collection as for data finding (by its own key)</remarks>
        Public Sub New(ByVal ownerCollection As FixedTubes, ByVal key As Integer)
            MyBase.New(ownerCollection, key)

        End Sub
        ''' <summary>
        ''' reading every fields of DB-table.
        ''' </summary>
        ''' <param name="dr">row of data table</param>
        ''' <remarks></remarks>
        Public Sub ReadField(ByVal dr As OleDb.OleDbDataReader)
            ' Order, Mark and TubeType are converted directly, so a null in these columns fails
            ' the conversion instead of falling back to a default.
            Order = dr("Order")
            _text = dr("Mark")
            TubeType = dr("TubeType")
            GasPipeSize = ReadDBDecimal(dr, "GasPipeSize")
            LiquidPipeSize = ReadDBDecimal(dr, "LiquidPipeSize")
            DischargePipeSize = ReadDBDecimal(dr, "DischargePipeSize")
            SizeUpCoef = ReadDBDecimal(dr, "SizeUpCoef")
            ' Columns AddCharge1..AddCharge5 map to indexes 0..4 of AddCharge.
            For i As Integer = 1 To MaxAddChargeCount
                AddCharge(i - 1) = ReadDBDouble(dr, "AddCharge" & i.ToString)
            Next
            For i As Integer = 1 To MaxSizeUpIndex
                SizeUpKey(i) = ReadDBInteger(dr, "SizeUpID" & i.ToString)
            Next
        End Sub
        ''' <summary>
        ''' Create the sizing text pattern.
        ''' [GasPipeSize][delimiter][DischargePipeSize][delimiter][LiquidPipeSize]
        ''' if TubeType is not 3-way then [GasPipeSize][delimiter][LiquidPipeSize] returned 
        ''' </summary>
        ''' <param name="delimiter">Between each field.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetTubingSizeMergedText(Optional ByVal delimiter As String = "x", Optional ByVal isDischarge As Boolean = False, Optional ByVal isLiquid As Boolean = False) As String
            GetTubingSizeMergedText = ""
            ' Sizes are ordered gas, discharge, liquid. For example, gas 15.88 and liquid 9.52
            ' give "15.88x9.52". A three-way tube with discharge 12.7 gives "15.88x12.70x9.52".
            ' The decimal separator follows the current culture.
            GetTubingSizeMergedText += GasPipeSize.ToString("0.00")
            If TubeType = SpgGlobalModule.TubeTypes._3Way Then GetTubingSizeMergedText += (delimiter & DischargePipeSize.ToString("0.00"))
            GetTubingSizeMergedText += (delimiter & LiquidPipeSize.ToString("0.00"))
        End Function
    End Class
    Friend Class FixedTubes
        Inherits Belsara.BaseCollections.DataFixedKeyCollectionBase(Of FixedTubes, Integer, FixedTube)
        Private Const _tableName As String = "Tubing Size"
        Public Sub New(ByVal cn As OleDb.OleDbConnection)
            Dim Cmd As OleDb.OleDbCommand
            Dim dr As OleDb.OleDbDataReader
            ' The connection must already be open for ExecuteReader to succeed.
            Cmd = New OleDb.OleDbCommand("SELECT * FROM [" & _tableName & "]", cn)
            dr = Cmd.ExecuteReader
            Try
                Do While dr.Read
                    ' Each row's "Key" column becomes the item key, and the item reads its fields only
                    ' after it has been added.
                    Dim item As FixedTube = Add(CInt(dr("Key")))
                    item.ReadField(dr)
                Loop
            Finally
                dr.Close()
            End Try
        End Sub
        ''' <summary>
        ''' Due to mode types to constainedPipeSize. GasPipeSize-TubeType-DischargePipeSize-LiquidPipeSize is a key of TubeSize in inGradPlus. 
        ''' As default [dischargePipeSize] = 0 the mode is TubeTypes._2Way
        ''' </summary>
        ''' <param name="gasPipeSize"></param>
        ''' <param name="dischargePipeSize"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Find(ByVal gasPipeSize As Double, ByVal liquidPipeSize As Double, Optional ByVal dischargePipeSize As Double = 0) As FixedTube
            Dim item As FixedTube = Nothing

            ' A discharge size of exactly 0 is what selects two-way mode. Any non-zero value
            ' searches only three-way tubes.
            Dim tubeType As SpgGlobalModule.TubeTypes = If(dischargePipeSize = 0, SpgGlobalModule.TubeTypes._2Way, SpgGlobalModule.TubeTypes._3Way)

            If tubeType = SpgGlobalModule.TubeTypes._2Way Then
                For Each tubeItem As FixedTube In Me
                    ' The stored Decimal sizes are compared to the arguments by exact Double
                    ' equality. A caller must pass the same value the table holds, not a rounded
                    ' or computed one.
                    If tubeItem.TubeType = SpgGlobalModule.TubeTypes._2Way AndAlso Convert.ToDouble(tubeItem.GasPipeSize) = gasPipeSize And Convert.ToDouble(tubeItem.LiquidPipeSize) = liquidPipeSize Then
                        item = tubeItem
                        Exit For
                    End If
                Next
            Else
                For Each tubeItem As FixedTube In Me
                    If tubeItem.TubeType = SpgGlobalModule.TubeTypes._3Way AndAlso Convert.ToDouble(tubeItem.GasPipeSize) = gasPipeSize And Convert.ToDouble(tubeItem.LiquidPipeSize) = liquidPipeSize And Convert.ToDouble(tubeItem.DischargePipeSize) = dischargePipeSize Then
                        item = tubeItem
                        Exit For
                    End If
                Next
            End If
            ' This is the first match in collection order, or Nothing when no tube matches.
            Return item
        End Function
        Protected Overrides Function CreateItem(ByVal key As Integer) As Object
            Return New FixedTube(Me, key)
        End Function
    End Class
    Public Class FixedTubeSizeTableItem
        Public TableKey As Integer = 0
        Public Order As Integer = 0
        Public Capacity As Double = 0
        Public GasPipeSize As Double = 0
        Public LiquidPipeSize As Double = 0
        Public GasPipeSize3Way As Double = 0
        Public DischargePipeSize3Way As Double = 0
        Public LiquidPipeSize3Way As Double = 0

        Public Sub New(ByVal dr As DataRow)
            ' TableKey, Order and Capacity are not null-checked, so a null in any of them fails
            ' the conversion.
            TableKey = dr("TableKey")
            Order = dr("Order")
            Capacity = dr("Capacity")
            ' A null size column leaves that size at 0, so 0 means no size is given for that
            ' capacity.
            If Not TypeOf dr("GasPipeSize") Is DBNull Then GasPipeSize = dr("GasPipeSize")
            If Not TypeOf dr("LiquidPipeSize") Is DBNull Then LiquidPipeSize = dr("LiquidPipeSize")
            If Not TypeOf dr("GasPipeSize3Way") Is DBNull Then GasPipeSize3Way = dr("GasPipeSize3Way")
            If Not TypeOf dr("LiquidPipeSize3Way") Is DBNull Then LiquidPipeSize3Way = dr("LiquidPipeSize3Way")
            If Not TypeOf dr("DischargePipeSize3Way") Is DBNull Then DischargePipeSize3Way = dr("DischargePipeSize3Way")

        End Sub
    End Class

End Namespace
