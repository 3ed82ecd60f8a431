' Holds one row of a breaker capacity table: a key, a maximum current and two arrays of per-column
' capacities copied from a DataRow.
Option Explicit On

Imports Belsara.BaseCollections

Namespace FixedDataObjects
  Public Class FixedPowerSupplyBreakerCapacity

    'MaxBreakerCapacityColumnCountの値はマスターDBの下記テーブルの最大数と合わせること
    '・DAN-E010-007 Breaker Selection Standard(TNL-BBS) 
    '・DAN-E010-008 Breaker Selection Standard(TNL-YXB) <508>
    Public ReadOnly MaxBreakerCapacityColumnCount As Integer = 12

    Public Key As Integer = 0
    Public MaxElectricCurrent As Integer = 0
    ''' <summary>
    ''' Instance initializers run in declaration order, so both arrays are sized from the count of
    ''' 12 and hold 12 elements, indices 0 to 11.
    ''' </summary>
    Public ELBCapa(CInt(MaxBreakerCapacityColumnCount - 1)) As Integer
    Public SwitchCapa(CInt(MaxBreakerCapacityColumnCount - 1)) As Integer

    Public Sub New(ByVal dr As System.Data.DataRow)

      Key = CInt(dr("Key"))
      MaxElectricCurrent = CInt(dr("MaxElectricCurrent"))

      ' ELBCapa1 to ELBCapa12 and SwitchCapa1 to SwitchCapa12 fill indices 0 to 11; every column
      ' must be non-null, since CInt of DBNull throws.
      For i As Integer = 1 To MaxBreakerCapacityColumnCount
        ELBCapa(i - 1) = CInt(dr("ELBCapa" + i.ToString))       '<508>
        SwitchCapa(i - 1) = CInt(dr("SwitchCapa" + i.ToString)) '<508>
      Next

    End Sub

  End Class
End Namespace
