' Stand-in for the host's ESRI.ArcGIS.esriSystem.IZipArchive (ZipArchiveClass): writes a zip archive
' (System.IO.Compression) holding the files added, each under its file name; opens one, lists its
' entries (IEnumBSTR) and extracts one into a folder.
Imports System.IO
Imports System.IO.Compression

Namespace ESRI.ArcGIS.esriSystem
    Public Interface IZipArchive
        Sub CreateArchive(ByVal path As String)
        Sub AddFile(ByVal path As String)
        Sub CloseArchive()
        Sub OpenArchive(ByVal path As String)
        Function GetFileNames() As IEnumBSTR
        Sub ExtractFile(ByVal name As String, ByVal folder As String)
    End Interface

    ''' <summary>Texts one after another; Next gives Nothing after the last.</summary>
    Public Interface IEnumBSTR
        Function [Next]() As String
    End Interface

    Friend Class EnumBSTR
        Implements IEnumBSTR
        Private ReadOnly m_items As IEnumerator(Of String)
        Public Sub New(ByVal items As IEnumerable(Of String))
            m_items = items.GetEnumerator()
        End Sub
        Public Function [Next]() As String Implements IEnumBSTR.Next
            Return If(m_items.MoveNext(), m_items.Current, Nothing)
        End Function
    End Class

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

        Public Sub OpenArchive(ByVal path As String) Implements IZipArchive.OpenArchive
            m_archive = ZipFile.OpenRead(path)
        End Sub

        Public Function GetFileNames() As IEnumBSTR Implements IZipArchive.GetFileNames
            Return New EnumBSTR(m_archive.Entries.Select(Function(e) e.FullName).ToList())
        End Function

        ''' <summary>Writes the entry into the folder under its path in the archive.</summary>
        Public Sub ExtractFile(ByVal name As String, ByVal folder As String) Implements IZipArchive.ExtractFile
            Dim target = IO.Path.Combine(folder, name)
            Directory.CreateDirectory(IO.Path.GetDirectoryName(target))
            m_archive.GetEntry(name).ExtractToFile(target, True)
        End Sub
    End Class
End Namespace
