Imports System
Imports System.IO
Imports System.Text
Imports System.Drawing
Imports System.Drawing.Imaging


''' <summary>
''' Converts one cache file per call; the shared method keeps no state between calls.
''' </summary>
Public Class Converter
  Public Shared Sub ConvertCacheFileTotexture(cacheFile As FileInfo, outputDir As DirectoryInfo)
    Dim headBytes As Byte() = New Byte(36) {}
    Try
      Using fs As FileStream = New FileStream(cacheFile.FullName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 8)
        ' A file shorter than 36 bytes leaves the rest of the buffer zero, and only the first
        ' three bytes are used below.
        fs.Read(headBytes, 0, 36)
        fs.Flush()

        ' Six hex characters are the first three bytes, e.g. bytes 71, 73, 70 give "474946".
        Dim fileHead As String = Byte2Hex(headBytes).Substring(0, 6)
        Dim fileSuffix As String = Nothing
        Dim imgFormat As ImageFormat = Nothing

        If fileHead = "474946" Then
          fileSuffix = ".gif"
          imgFormat = ImageFormat.Gif
        ElseIf fileHead = "FFD8FF" Then
          fileSuffix = ".jpg"
          imgFormat = ImageFormat.Jpeg
        ElseIf fileHead = "00000A" OrElse fileHead = "000002" Then
          fileSuffix = ".tga"
          imgFormat = ImageFormat.Png
        ElseIf fileHead = "89504E" Then
          fileSuffix = ".png"
          imgFormat = ImageFormat.Png
        ElseIf fileHead = "424D36" OrElse fileHead = "424D38" Then
          fileSuffix = ".bmp"
          imgFormat = ImageFormat.Bmp
        End If

        ' An unrecognised header leaves both values Nothing, so the file is skipped without
        ' output.
        If fileSuffix IsNot Nothing AndAlso imgFormat IsNot Nothing Then
          If Not File.Exists(Path.Combine(outputDir.FullName, cacheFile.Name)) Then '将.0 文件转换为文图格式文件        

            Try
              ' Decode or save failures are swallowed here, so only stream errors reach the outer
              ' handler.
              Using img As Image = Image.FromFile(cacheFile.FullName)
                img.Save(Path.Combine(outputDir.FullName, Path.GetFileNameWithoutExtension(cacheFile.Name) & fileSuffix), imgFormat)
              End Using
            Catch
            End Try
          End If
        End If

      End Using
    Catch e As Exception
      Console.WriteLine(e.Message)
      ' Waits until a console line is entered.
      Console.ReadLine()
    End Try
  End Sub

  Private Shared Function Byte2Hex(comByte As Byte()) As String
    Dim builder As New StringBuilder(comByte.Length * 3)
    '逐字节变为2位16进制数  
    For Each data As Byte In comByte

      ' Each byte becomes two lowercase hex digits, padded so 10 gives "0a".
      builder.Append(Convert.ToString(data, 16).PadLeft(2, "0"c))
    Next
    ' Uppercasing lets the uppercase signatures above match.
    Return builder.ToString().ToUpper()
  End Function
End Class
