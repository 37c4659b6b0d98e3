' Generic form of the binary-serialization deep copy. It serializes target to memory, rewinds,
' deserializes, and casts back to T, closing the stream even when a step throws.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Namespace Common
  Public Class DeepCopyHelper

    Public Shared Function DeepCopy(Of T)(ByVal target As T) As T
      Dim bf As New BinaryFormatter()
      Dim ms As New MemoryStream()
      Try
        bf.Serialize(ms, target)
        ms.Position = 0
        DeepCopy = CType(bf.Deserialize(ms), T)
      Finally
        ms.Close()
      End Try
    End Function
  End Class
End Namespace
