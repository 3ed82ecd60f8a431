' Converts objects to and from byte arrays with BinaryFormatter over an in-memory stream, so
' Deserialize expects bytes that Serialize produced.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Namespace Utilitys

	'------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>Serialize class</summary>
	''' <remarks></remarks>
	'------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	Public Class SerializeTools

		''' <summary>
		''' The whole object graph must be serializable for BinaryFormatter; the bytes are copied
		''' out with ToArray before the stream is closed.
		''' </summary>
		Public Overloads Shared Function Serialize(ByVal obj As Object) As Byte()

			Dim serializer As BinaryFormatter = New BinaryFormatter
			Dim val As Byte()
			Dim ms As MemoryStream = New MemoryStream

			serializer.Serialize(ms, obj)
			val = ms.ToArray
			ms.Close()
			ms.Dispose()
			Return val

		End Function

		''' <summary>
		''' The result is returned as Object, so the caller casts it to the expected type.
		''' </summary>
		Public Overloads Shared Function Deserialize(ByVal objectBytes As Byte()) As Object

			Dim serializer As BinaryFormatter = New BinaryFormatter
			Dim val As Object
			Dim ms As MemoryStream = New MemoryStream(objectBytes)

			val = serializer.Deserialize(ms)
			ms.Close()
			ms.Dispose()
			Return val

		End Function

	End Class

End Namespace
