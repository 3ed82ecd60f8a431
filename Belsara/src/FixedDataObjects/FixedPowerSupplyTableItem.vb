' Holds one power supply table row for a combination of model, indoor unit type and indoor unit
' count, with switch and ELB size texts plus width and length texts. MakePowerSupplyTableKey
' builds the key from those three values, and text columns that are null keep their defaults.
Option Explicit On

Imports Belsara.BaseCollections
Imports Talvato.SpgGlobalModule

Namespace FixedDataObjects
  Public Class FixedPowerSupplyTableItem
    Public Key As String = ""
    Public IndoorUnitTypeID As Integer = 0
    Public IndoorUnitCount As Integer = 0
    Public ModelName As String = ""
    Public PowerSwitchSizeText As String = ""
    Public ELBSizeText As String = ""
    Public OutMinWidth As String = ""       '<508>
    ''' <summary>
    ''' Each array has six elements. Columns 1 to 6 map to indices 0 to 5, and a null column leaves
    ''' its element Nothing rather than an empty string.
    ''' </summary>
    Public OutLength(5) As String '<508>
    Public InMinWidth As String = ""
    Public InLength(5) As String

    Public Sub New(ByVal dr As System.Data.DataRow)
      ' IndoorUnitTypeKey and IndoorUnitCount go through CInt, so they must be non-null. The three
      ' key inputs are read before the key is built.
      IndoorUnitTypeID = CInt(dr("IndoorUnitTypeKey"))
      IndoorUnitCount = CInt(dr("IndoorUnitCount"))
      ModelName = dr("StockNumber").ToString
      Key = MakePowerSupplyTableKey(IndoorUnitTypeID, ModelName, IndoorUnitCount)
      If Not TypeOf dr("PowerSwitchSizeText") Is System.DBNull Then PowerSwitchSizeText = dr("PowerSwitchSizeText").ToString
      If Not TypeOf dr("ELBSizeText") Is System.DBNull Then ELBSizeText = dr("ELBSizeText").ToString
      If Not TypeOf dr("OutMinWidth") Is System.DBNull Then OutMinWidth = dr("OutMinWidth").ToString
      For i As Integer = 1 To 6
        If Not TypeOf dr("OutLength" + i.ToString) Is System.DBNull Then OutLength(i - 1) = dr("OutLength" + i.ToString).ToString
      Next
      If Not TypeOf dr("InMinWidth") Is System.DBNull Then InMinWidth = dr("InMinWidth").ToString
      For i As Integer = 1 To 6
        If Not TypeOf dr("InLength" + i.ToString) Is System.DBNull Then InLength(i - 1) = dr("InLength" + i.ToString).ToString
      Next
    End Sub

  End Class
End Namespace
