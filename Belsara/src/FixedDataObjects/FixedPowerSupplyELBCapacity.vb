' Holds one row of an ELB capacity table, copying the key and columns ELBCapa1 to ELBCapa14 into
' array indices 0 to 13.
Option Explicit On

Imports Belsara.BaseCollections

Namespace FixedDataObjects
  Public Class FixedPowerSupplyELBCapacity

    'MaxBreakerCapacityColumnCountの値はマスターDBの下記テーブルの最大値と合わせること
    '・DAN-E010-005 ELB and Leak Breaker Size(TNL-BS)
    Public ReadOnly MaxPowerSupplyELBCapacityColumnCount As Integer = 14

    Public Key As Integer = 0
    Public ELBCapa(CInt(MaxPowerSupplyELBCapacityColumnCount - 1)) As Integer

    Public Sub New(ByVal dr As System.Data.DataRow)

      Key = CInt(dr("Key"))

      ' Each of the 14 columns must be non-null, because CInt of DBNull throws.
      For i As Integer = 1 To MaxPowerSupplyELBCapacityColumnCount
        ELBCapa(i - 1) = CInt(dr("ELBCapa" + i.ToString))
      Next

    End Sub

  End Class
End Namespace
