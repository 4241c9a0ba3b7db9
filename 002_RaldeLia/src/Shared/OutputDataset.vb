Namespace RaldeLia
    ''' <summary>
    ''' The record of the output dataset that a wizard's save dialog chose: the full path of the
    ''' shapefile, its name without extension, its folder, the category of that location, and
    ''' whether a dataset of that name exists already (the user then agreed to replace it).
    ''' Every record name the wizards use inherits this class. The wizards read a record that no
    ''' save dialog has filled yet (Nothing) as an empty one: its parts are read through the
    ''' functions of OutputDatasetParts.
    ''' </summary>
    Public Class OutputDataset
        Friend m_fullName As String = ""
        Friend m_baseName As String = ""
        Friend m_locationPath As String = ""
        Friend m_locationCategory As String = ""
        Friend m_classReplace As Boolean

        Public Const ShapefileCategory As String = "Shapefile"
        ' The files a shapefile dataset is made of.
        Private Shared ReadOnly DatasetFiles() As String = {".shp", ".shx", ".dbf", ".prj", ".cpg", ".sbn", ".sbx", ".qix", ".shp.xml"}

        ''' <summary>Fills the record's parts from the path of a shapefile (".shp" is added when missing).</summary>
        Public Sub SetPath(ByVal path As String)
            If Not path.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) Then path &= ".shp"
            m_fullName = IO.Path.GetFullPath(path)
            m_locationPath = IO.Path.GetDirectoryName(m_fullName)
            m_baseName = IO.Path.GetFileNameWithoutExtension(m_fullName)
            m_locationCategory = ShapefileCategory
            m_classReplace = IO.File.Exists(m_fullName)
        End Sub

        ''' <summary>
        ''' The save dialog: asks for the output shapefile (confirming the replacement of an existing
        ''' one) and fills the record, created when it is Nothing. False when the user cancels.
        ''' </summary>
        Public Shared Function Choose(Of T As {OutputDataset, New})(ByVal title As String, ByRef record As T, ByVal owner As Object) As Boolean
            Using dlg As New SaveFileDialog()
                dlg.Title = title
                dlg.Filter = "Shapefile (*.shp)|*.shp"
                dlg.OverwritePrompt = True
                If dlg.ShowDialog(TryCast(owner, IWin32Window)) <> DialogResult.OK Then Return False
                If record Is Nothing Then record = New T
                record.SetPath(dlg.FileName)
                Return True
            End Using
        End Function

        ''' <summary>True when the dataset exists at its location.</summary>
        Public Shared Function Exists(ByVal locationPath As String, ByVal baseName As String, ByVal locationCategory As String) As Boolean
            Return IO.File.Exists(IO.Path.Combine(locationPath, baseName & ".shp"))
        End Function

        ''' <summary>
        ''' Deletes the dataset so that it can be replaced. True when no file of it is left (also when
        ''' there was none), False when one could not be deleted.
        ''' </summary>
        Public Shared Function Delete(ByVal locationPath As String, ByVal baseName As String, ByVal locationCategory As String) As Boolean
            For Each part As String In DatasetFiles
                Dim file As String = IO.Path.Combine(locationPath, baseName & part)
                Try
                    If IO.File.Exists(file) Then IO.File.Delete(file)
                Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                    Return False
                End Try
            Next
            Return True
        End Function
    End Class
End Namespace

' The parts of an output record, read as the wizards read them: a record that is still Nothing reads
' as an empty one ("" and False).
Public Module OutputDatasetParts
    Private ReadOnly Unfilled As New RaldeLia.OutputDataset
    <Runtime.CompilerServices.Extension()>
    Public Function fullName(ByVal record As RaldeLia.OutputDataset) As String
        Return If(record, Unfilled).m_fullName
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function baseName(ByVal record As RaldeLia.OutputDataset) As String
        Return If(record, Unfilled).m_baseName
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function locationPath(ByVal record As RaldeLia.OutputDataset) As String
        Return If(record, Unfilled).m_locationPath
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function locationCategory(ByVal record As RaldeLia.OutputDataset) As String
        Return If(record, Unfilled).m_locationCategory
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function classReplace(ByVal record As RaldeLia.OutputDataset) As Boolean
        Return If(record, Unfilled).m_classReplace
    End Function
End Module
