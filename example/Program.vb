' Converts every file of a cache folder: Example.exe cacheDir outputDir
Module Program
  Sub Main(args As String())
    Dim outputDir As DirectoryInfo = Directory.CreateDirectory(args(1))
    For Each cacheFile As FileInfo In New DirectoryInfo(args(0)).GetFiles()
      Converter.ConvertCacheFileTotexture(cacheFile, outputDir)
    Next
  End Sub
End Module
