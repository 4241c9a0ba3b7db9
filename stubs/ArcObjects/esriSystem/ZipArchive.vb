' Stand-in for the host's ESRI.ArcGIS.esriSystem.IZipArchive (ZipArchiveClass): writes a zip archive
' (System.IO.Compression) holding the files added, each under its file name.
Imports System.IO
Imports System.IO.Compression

Namespace ESRI.ArcGIS.esriSystem
    Public Interface IZipArchive
        Sub CreateArchive(ByVal path As String)
        Sub AddFile(ByVal path As String)
        Sub CloseArchive()
    End Interface

    Public Class ZipArchiveClass
        Implements IZipArchive

        Private m_archive As ZipArchive

        Public Sub CreateArchive(ByVal path As String) Implements IZipArchive.CreateArchive
            m_archive = ZipFile.Open(path, ZipArchiveMode.Create)
        End Sub

        Public Sub AddFile(ByVal path As String) Implements IZipArchive.AddFile
            m_archive.CreateEntryFromFile(path, IO.Path.GetFileName(path))
        End Sub

        Public Sub CloseArchive() Implements IZipArchive.CloseArchive
            m_archive.Dispose()
        End Sub
    End Class
End Namespace
