Public Class ConverterTests
  ' A fresh empty folder under the temporary folder.
  Private Shared Function NewDir() As DirectoryInfo
    Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()))
  End Function

  ' Draws a 16x16 picture as the cache file a.0 in a fresh folder; at 16x16 a BMP's size
  ' ends in byte 36, the header that Converter takes for a BMP.
  Private Shared Function DrawCacheFile(format As ImageFormat) As FileInfo
    Dim cacheFile As New FileInfo(Path.Combine(NewDir().FullName, "a.0"))
    Using bmp As New Bitmap(16, 16)
      bmp.Save(cacheFile.FullName, format)
    End Using
    Return cacheFile
  End Function

  <Theory>
  <InlineData("Gif", ".gif")>
  <InlineData("Jpeg", ".jpg")>
  <InlineData("Png", ".png")>
  <InlineData("Bmp", ".bmp")>
  Public Sub ConvertsEachFormat(formatName As String, suffix As String)
    Dim format As ImageFormat = GetType(ImageFormat).GetProperty(formatName).GetValue(Nothing)
    Dim outputDir As DirectoryInfo = NewDir()
    Converter.ConvertCacheFileTotexture(DrawCacheFile(format), outputDir)
    Using img As Image = Image.FromFile(Path.Combine(outputDir.FullName, "a" & suffix))
      Assert.Equal(New Size(16, 16), img.Size)
    End Using
  End Sub

  <Fact>
  Public Sub SkipsUnknownHeaderAndExistingName()
    ' A text file is no picture.
    Dim textFile As New FileInfo(Path.Combine(NewDir().FullName, "a.0"))
    File.WriteAllText(textFile.FullName, "no picture")
    Dim outputDir As DirectoryInfo = NewDir()
    Converter.ConvertCacheFileTotexture(textFile, outputDir)
    Assert.Empty(outputDir.GetFiles())

    ' A file of the cache file's own name already stands in the output folder.
    File.WriteAllText(Path.Combine(outputDir.FullName, "a.0"), "")
    Converter.ConvertCacheFileTotexture(DrawCacheFile(ImageFormat.Png), outputDir)
    Assert.False(File.Exists(Path.Combine(outputDir.FullName, "a.png")))
  End Sub

  <Fact>
  Public Sub PrintsMessageOfUnreadableFile()
    Dim output As New StringWriter()
    Console.SetIn(New StringReader(""))
    Console.SetOut(output)
    Converter.ConvertCacheFileTotexture(New FileInfo(Path.Combine(NewDir().FullName, "gone.0")), NewDir())
    Assert.Contains("gone.0", output.ToString())
  End Sub
End Class
