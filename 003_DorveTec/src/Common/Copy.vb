' Deep-copies any object graph by binary-serializing it into a memory stream and deserializing it
' straight back, so the result shares no references with the source. Every object reachable from
' source must be serializable, or Serialize throws.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO

Namespace Common
  ''' <summary>
  ''' コピーロジック
  ''' </summary>
  ''' <remarks></remarks>
  Public Class Copy

    ''' <summary>
    '''   ディープコピー
    ''' </summary>
    ''' <param name="source">[コピー元]オブジェクト</param>
    ''' <returns>[コピー先]オブジェクト</returns>
    ''' <remarks></remarks>
    Public Shared Function DeepClone(ByVal source As Object) As Object

      Dim newObj As Object = Nothing

      Using stream As New MemoryStream()
        'シリアル化用のフォーマッタを生成
        Dim formatter As New BinaryFormatter()
        ' オブジェクトグラフ全体をシリアル化
        formatter.Serialize(stream, source)
        ' 新しいオブジェクトに割り当て（逆シリアル化する）
        stream.Position = 0
        ' The stream is rewound first because Serialize leaves the position at the end, where
        ' Deserialize would find no data.
        newObj = formatter.Deserialize(stream)
      End Using

      ' 新しいオブジェクトを返す。
      Return newObj

    End Function
  End Class
End Namespace
