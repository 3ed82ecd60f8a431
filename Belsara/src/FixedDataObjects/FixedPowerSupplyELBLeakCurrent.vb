' Holds one leak-current table row, copying key, capacity and leak current from a DataRow; all
' three columns must be non-null for CInt.
Option Explicit On

Imports Belsara.BaseCollections

Namespace FixedDataObjects
  Public Class FixedPowerSupplyELBLeakCurrent

    Public Key As Integer = 0
    Public Capacity As Integer = 0
    Public LeakElectricCurrent As Integer = 0

    Public Sub New(ByVal dr As System.Data.DataRow)

      Key = CInt(dr("Key"))
      Capacity = CInt(dr("Capacity"))
      LeakElectricCurrent = CInt(dr("LeakElectricCurrent"))

    End Sub

  End Class
End Namespace
