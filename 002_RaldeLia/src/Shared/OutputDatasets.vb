' The names of the record of the chosen output dataset (each inherits RaldeLia.OutputDataset), of the
' save dialog that fills it, and of the checks the wizards make before replacing it: delete it so it
' can be replaced, or ask whether it exists.
Partial Public Module OutputDatasets
    ''' <summary>
    ''' Choose shows a SaveFileDialog limited to *.shp with OverwritePrompt set, so replacing an
    ''' existing file is confirmed in the dialog; on OK it creates record when Nothing and fills it
    ''' through SetPath, and on cancel it returns False before touching record.
    ''' </summary>
    Public Function _SetResultAsPolyFeatClass(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        ' CStr turns the title Object into text, so a number such as 12 becomes "12"; a value CStr
        ' cannot convert throws InvalidCastException before the dialog opens.
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' Every save-dialog name in this file leads to that one shapefile dialog, so an output chosen
    ''' through a table or geodatabase name is still a .shp path with locationCategory "Shapefile".
    ''' </summary>
    Public Function BrowseForSaveTable(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' Exists ignores the category and tests only locationPath combined with name &amp; ".shp".
    ''' Example: ("C:\out", "roads", anything) is True only when C:\out\roads.shp exists; a stray
    ''' roads.dbf alone gives False.
    ''' </summary>
    Public ReadOnly cDataSetExists As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    ''' <summary>
    ''' The three Object arguments are converted to String on the call, so a value with no string
    ''' conversion throws InvalidCastException rather than returning False.
    ''' </summary>
    Public ReadOnly cf_IsClassInExtension As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    ''' <summary>
    ''' Example: choosing "roads" in C:\out fills fullName C:\out\roads.shp, baseName roads,
    ''' locationPath C:\out, and sets classReplace True only when that file existed as SetPath ran.
    ''' </summary>
    Public Function cGetSaveShape(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' Delete works down .shp, .shx, .dbf, .prj, .cpg, .sbn, .sbx, .qix and .shp.xml, removing each
    ''' file of that base name that exists; True means none is left, including when there were none
    ''' to begin with.
    ''' </summary>
    Public ReadOnly CheckClassName As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    ''' <summary>
    ''' An IOException or UnauthorizedAccessException stops the run with False, and files deleted
    ''' before it stay deleted. Example: if roads.dbf is locked, roads.shp and roads.shx are already
    ''' gone when False returns.
    ''' </summary>
    Public ReadOnly CheckDestinationFeatureClass As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    ''' <summary>
    ''' Exceptions of other types do not match Delete's filter and reach the caller of this
    ''' delegate.
    ''' </summary>
    Public ReadOnly CheckExistingFeatureClass As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    ''' <summary>
    ''' AddressOf binds MapLayers.IsOpen directly, so the two Object arguments go to it as they are;
    ''' this name takes no category, unlike the lambdas around it.
    ''' </summary>
    Public ReadOnly isLayerAlreadyLoaded As Func(Of Object, Object, Boolean) = AddressOf Global.RaldeLia.MapLayers.IsOpen
    ''' <summary>
    ''' The category is accepted so the signature matches the three-argument checks, and is then
    ''' dropped; only path and name reach MapLayers.IsOpen.
    ''' </summary>
    Public ReadOnly isItemAlreadyLoaded As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.MapLayers.IsOpen(path, name)
    ''' <summary>
    ''' The same call as isItemAlreadyLoaded, so both give one answer for one path and name.
    ''' </summary>
    Public ReadOnly CheckInTOCAndOpen As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.MapLayers.IsOpen(path, name)
    ''' <summary>
    ''' The arguments run path, name, category; with path and name swapped, Delete combines them the
    ''' other way round and looks for files in a different place.
    ''' </summary>
    Public ReadOnly checkLayerName As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    ''' <summary>
    ''' checkLayerName and checkOutput both run Delete, so calling either removes the dataset's
    ''' files; an existence-only answer comes from the names bound to Exists.
    ''' </summary>
    Public ReadOnly checkOutput As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    ''' <summary>
    ''' Example: a name typed as "parcels.SHP" is kept as it is, because SetPath's extension test
    ''' ignores case, while "parcels" gains ".shp".
    ''' </summary>
    Public Function ChooseDataAddDialogToSaveFileGDBWS(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' ClassExists, DataExist and the other names bound to Exists give identical answers for
    ''' identical arguments; only their spelling differs.
    ''' </summary>
    Public ReadOnly ClassExists As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    ''' <summary>
    ''' Example: a name with a dot such as "a.b" becomes a.b.shp with baseName "a.b", because only
    ''' the last extension is removed.
    ''' </summary>
    Public Function Create_Layer(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' Exists expects baseName without its extension: passing "roads.shp" tests roads.shp.shp and
    ''' gives False even when roads.shp exists.
    ''' </summary>
    Public ReadOnly DataExist As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    ''' <summary>
    ''' A relative file name is made absolute by GetFullPath in SetPath, against the process's
    ''' current directory.
    ''' </summary>
    Public Function DataSourceSelection(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' Delete_Layer removes files on disk; nothing in this call touches a map layer.
    ''' </summary>
    Public ReadOnly Delete_Layer As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    ''' <summary>
    ''' IO and access failures inside Delete arrive here as False rather than as exceptions, so any
    ''' message about them is the caller's to give.
    ''' </summary>
    Public ReadOnly DeleteExistingData As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    Public ReadOnly DeleteFeatureClass As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    ''' <summary>
    ''' Example: DeleteOutputDataset("C:\out", "roads", "Shapefile") with only roads.shp, roads.shx
    ''' and roads.dbf present removes those three and returns True.
    ''' </summary>
    Public ReadOnly DeleteOutputDataset As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    ''' <summary>
    ''' When no file of those names exists at the location, as for a folder without that shapefile,
    ''' it returns True with nothing removed.
    ''' </summary>
    Public ReadOnly delFeatureClassInGDB As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    ''' <summary>
    ''' When record is already filled, Choose overwrites all five fields with the new choice, and
    ''' nothing of the earlier choice is kept.
    ''' </summary>
    Public Function EF_OpenDialog(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' A False return means at least one part of the dataset could still be on disk.
    ''' </summary>
    Public ReadOnly ET_CheckForFeatureClass As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    ''' <summary>
    ''' ET_ClassExists reads the disk at call time, so its answer can differ from classReplace,
    ''' which was set when the dialog filled the record.
    ''' </summary>
    Public ReadOnly ET_ClassExists As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    Public Function ET_defineReqFileNameS(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' An owner that is not an IWin32Window makes TryCast give Nothing instead of throwing, and the
    ''' dialog still opens.
    ''' </summary>
    Public Function ET_Explorer(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' The owner is tried as an IWin32Window, so a Form or control passed here becomes the dialog's
    ''' parent window.
    ''' </summary>
    Public Function ET_GetGxDialog(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' ET_RemoveFile and etClassReplaceWarning run the same Delete; neither shows a warning, so any
    ''' message is the caller's.
    ''' </summary>
    Public ReadOnly ET_RemoveFile As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    Public ReadOnly etClassReplaceWarning As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    ''' <summary>
    ''' etDataTypeWSelect offers no choice of data type: the filter holds only the shapefile entry.
    ''' </summary>
    Public Function etDataTypeWSelect(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public ReadOnly ExistFClass As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    Public ReadOnly ExistsFC As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    ''' <summary>
    ''' FC_NAME_IS_OK reports True after deleting the dataset, or when none existed; the name is
    ''' used only to form the file paths.
    ''' </summary>
    Public ReadOnly FC_NAME_IS_OK As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    Public Function fDefineNewShape(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' fDeleteExisting removes the .prj and .cpg as well, so a later dataset of the same name finds
    ''' no leftover projection or code page file from the old one.
    ''' </summary>
    Public ReadOnly fDeleteExisting As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    ''' <summary>
    ''' FeatureClassExists gives the same answer as FileExists for the same arguments; only the .shp
    ''' file counts.
    ''' </summary>
    Public ReadOnly FeatureClassExists As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    Public ReadOnly FileExists As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    ''' <summary>
    ''' pFunk_IsWriteable gives the Exists answer: True when name.shp is already present, False when
    ''' it is not; no file is opened or written to decide.
    ''' </summary>
    Public ReadOnly pFunk_IsWriteable As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    ''' <summary>
    ''' FileExistsCat takes a category, but Exists does not read it, so two calls differing only in
    ''' category give the same answer.
    ''' </summary>
    Public ReadOnly FileExistsCat As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    ''' <summary>
    ''' FileOrPGDBExists looks only for a .shp file; no geodatabase is looked into, whatever the
    ''' category says.
    ''' </summary>
    Public ReadOnly FileOrPGDBExists As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    ''' <summary>
    ''' FindFeatureClassByString does no lookup by string; it asks the user through the dialog and
    ''' returns False on cancel.
    ''' </summary>
    Public Function FindFeatureClassByString(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public ReadOnly GeoDBItemExist As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    ''' <summary>
    ''' Only DialogResult.OK counts as a choice; any other result, such as Cancel, returns False.
    ''' </summary>
    Public Function getDataElement(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' GETEnvironment reads no environment setting; it is the same shapefile dialog as its
    ''' neighbours.
    ''' </summary>
    Public Function GETEnvironment(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' The OverwritePrompt confirmation happens inside the dialog, so when this returns True with
    ''' classReplace True, the replacement has already been agreed to.
    ''' </summary>
    Public Function getFileToSave(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Function GetInputReplacementTable(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' Example: a choice of "C:\gis\out\wells" fills baseName "wells" and locationPath
    ''' "C:\gis\out".
    ''' </summary>
    Public Function getNameAndPathFromDialog(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Function GetOuputData(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' GetOutput's title goes through CStr, so an Integer given here shows as its digits in the
    ''' title bar, unlike ResultWizardInit, which looks it up.
    ''' </summary>
    Public Function GetOutput(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Function GetOutputDataset(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Function GetOutputFIle(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Function GetOutputShapeName(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Function getResultFeatureClass(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Function GetSaveName(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' GetShapeFileOrTable cannot produce a table name: the filter holds only shapefiles and
    ''' SetPath adds ".shp".
    ''' </summary>
    Public Function GetShapeFileOrTable(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' GetShapePolygonOutput chooses no geometry; the record holds only path, names, category and
    ''' the replace flag.
    ''' </summary>
    Public Function GetShapePolygonOutput(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Function gpRoutes_getName(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' isFCExist and IsFileGDBFeatureClassExisting share the shapefile-only test; the second never
    ''' opens a file geodatabase.
    ''' </summary>
    Public ReadOnly isFCExist As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    Public ReadOnly IsFileGDBFeatureClassExisting As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    ''' <summary>
    ''' ExistLayer_showerror shows no error itself; its result is Delete's True or False.
    ''' </summary>
    Public ReadOnly ExistLayer_showerror As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    Public ReadOnly lDeleteTable As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    ''' <summary>
    ''' CheckMandatoryFields runs Delete, and no field is inspected.
    ''' </summary>
    Public ReadOnly CheckMandatoryFields As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    ''' <summary>
    ''' ListOutObjects lists nothing; it returns True only when one output was chosen.
    ''' </summary>
    Public Function ListOutObjects(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Function ManageShapeSave5(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' The negation of Exists: True when name.shp is absent, as for a fresh name, and also when the
    ''' folder itself does not exist, since IO.File.Exists then finds no file.
    ''' </summary>
    Public ReadOnly NOTexists_FileNameInDirectory As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Not Global.RaldeLia.OutputDataset.Exists(path, name, category)
    Public Function OpenForm(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Function openGxDialog(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        ' openGxDialog opens the Windows Forms SaveFileDialog, which the Using block in Choose
        ' disposes when Choose returns.
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public ReadOnly pCheckNewFeatureClass As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    Public Function PedirNombreObjeto(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' Paths are joined by IO.Path.Combine, so a locationPath with or without a trailing separator
    ''' leads to the same file.
    ''' </summary>
    Public ReadOnly pFileExist As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    Public Function prepareDesPathName(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' pSaveFileGeodatabase records the category "Shapefile" whatever its name says, so code
    ''' comparing locationCategory with ShapefileCategory sees a match.
    ''' </summary>
    Public Function pSaveFileGeodatabase(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Function pSetResultFC(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' Remove_Layer_from_TOC deletes the dataset's files; no map contents are touched through this
    ''' name.
    ''' </summary>
    Public ReadOnly Remove_Layer_from_TOC As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    ''' <summary>
    ''' ReplaceClass clears the old files so that a new dataset can be written under the same name;
    ''' it does not write the new one.
    ''' </summary>
    Public ReadOnly ReplaceClass As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    Public Function ResultWizardInit(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        ' Unlike every sibling, the title here is a resource key: ResourceText.GetText takes an
        ' Integer, so a key such as 12 is converted and the text it looks up becomes the dialog
        ' title; a title that is non-numeric text throws InvalidCastException.
        Return Global.RaldeLia.OutputDataset.Choose(Global.RaldeLia.ResourceText.GetText(title), record, owner)
    End Function
    Public Function SaveFile(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        ' The record parameter is ByRef, so a record that Choose creates reaches the caller's own
        ' variable.
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Function SaveFileHelput(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Function SaveKO(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Function saveStandAloneNewClass(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' sDialogSaveFileMXD still offers only *.shp, so the chosen file is a shapefile path, not a
    ''' map document.
    ''' </summary>
    Public Function sDialogSaveFileMXD(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Function selectClassInterpoateZ(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Function selectNewPolygonFileName(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Function SelectOutputFeatureClass(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' setFileFolder returns a file choice, not a folder; locationPath then holds that file's
    ''' folder.
    ''' </summary>
    Public Function setFileFolder(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' setVerifyFileFolder checks for name.shp in the folder, not for the folder itself. Example:
    ''' an existing but empty folder gives False.
    ''' </summary>
    Public ReadOnly setVerifyFileFolder As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    Public Function ShapeFileName(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Function ShowSelectETDataSetSaveToForm(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' ToolValidateAndShareWizard runs no validation; its result is the dialog's OK or cancel.
    ''' </summary>
    Public Function ToolValidateAndShareWizard(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
End Module
''' <summary>
''' Each empty class inherits the five record fields and gets an implicit parameterless constructor,
''' so it meets the {OutputDataset, New} constraint and Choose can create it when a wizard's
''' variable is still Nothing.
''' </summary>
Public Class AddItemInfo : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class ClassArgs : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class clsFrmTableName : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class clsSaveLayerProp : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class CreateFeatureClass : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class DataElementInfo : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class DatasetInfo : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class DataSourceInfo : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class DefLayerToCreate : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class ESRIDataset : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class esriDHCatalogLocation : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class ETClassMapping : Inherits Global.RaldeLia.OutputDataset : End Class
''' <summary>
''' ETDatasetInfo and the other records here add nothing of their own; read while still Nothing,
''' their parts come back as "" and False through OutputDatasetParts.
''' </summary>
Public Class ETDatasetInfo : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class etSaveTableSaveTable : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class ETshapeDatapath : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class etShapefileStruct : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class FeatureClassInfo : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class FeatureLayerInfo : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class GdbLocation : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class fileFolder : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class FileNamer : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class FormProp : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class FullClassName : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class FullFeatureClassName : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class FullNameInfo : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class GeoSetInfo : Inherits Global.RaldeLia.OutputDataset : End Class
''' <summary>
''' These are sibling classes, so a record of one type cannot be assigned to a variable of another;
''' only a variable typed OutputDataset accepts all of them.
''' </summary>
Public Class IDE : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class IDTFeatureLayer : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class IDTLayer : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class IHELFileName : Inherits Global.RaldeLia.OutputDataset : End Class
''' <summary>
''' infodestino has no members of its own, so its parts are read through the OutputDatasetParts
''' extensions fullName, baseName and the rest.
''' </summary>
Public Class infodestino : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class IReqNewFileName2 : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class IResultName : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class LayerNameInfo : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class OutputArgs : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class OutputClassInfo : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class OutputDataInfo : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class OutputShapeInfo : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class PublicTable : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class ResultClassInfo : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class Ret : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class SaveDialogInfo : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class SaveFileRecord : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class SelectedOutput : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class ShapeInfo : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class t_ArcLayerRecord : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class TemplateLayerInfo : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class TorvaRiaWizDataElement : Inherits Global.RaldeLia.OutputDataset : End Class
Public Class uBrowseDataset : Inherits Global.RaldeLia.OutputDataset : End Class
Partial Public NotInheritable Class AppGlobals
    ''' <summary>
    ''' Shared members of this class are reached through the class name, as
    ''' AppGlobals.BrowseForOutput, with no instance.
    ''' </summary>
    Public Shared Function BrowseForOutput(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' Nested types are named through their container, as AppGlobals.OutputLocation; being an
    ''' OutputDataset, it can be passed as T to any dialog name here.
    ''' </summary>
    Public Class OutputLocation : Inherits Global.RaldeLia.OutputDataset : End Class
    ''' <summary>
    ''' RemoveExistingOutput is a ReadOnly field, so its delegate is set once when the type is
    ''' initialized and cannot be reassigned by a wizard.
    ''' </summary>
    Public Shared ReadOnly RemoveExistingOutput As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
End Class
Partial Public NotInheritable Class AppUtil
    Public Shared ReadOnly CanReplaceClass As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    ''' <summary>
    ''' T is inferred from the record argument, so passing an AppUtil.OutputClassInfo variable fills
    ''' a record of that type.
    ''' </summary>
    Public Shared Function GetOutputClass(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' AppUtil.OutputClassInfo, clsETGlobal.OutputClassInfo, modGlobalWizard.OutputClassInfo,
    ''' OutputTools.OutputClassInfo and the top-level OutputClassInfo are five distinct types; a
    ''' wizard's variable must use the one its own code names.
    ''' </summary>
    Public Class OutputClassInfo : Inherits Global.RaldeLia.OutputDataset : End Class
End Class
Partial Public NotInheritable Class CatalogHelper
    Public Class CatalogItem : Inherits Global.RaldeLia.OutputDataset : End Class
    Public Shared ReadOnly CheckItemExistence As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    ''' <summary>
    ''' A record that already exists is refilled in place, so other references to the same object
    ''' see the new path.
    ''' </summary>
    Public Shared Function SelectOutputItem(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
End Class
Partial Public NotInheritable Class clsETGlobal
    Public Shared ReadOnly CheckClsExist As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    ''' <summary>
    ''' CreateNewLayer creates no layer; it only fills the record's path, names, folder, category
    ''' and replace flag.
    ''' </summary>
    Public Shared Function CreateNewLayer(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Class OutputClassInfo : Inherits Global.RaldeLia.OutputDataset : End Class
End Class
Partial Public NotInheritable Class clsFileGeoDatabaseUtil
    Public Shared ReadOnly ClassExist As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    Public Shared Function ET_TRS(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Class structFullPathName : Inherits Global.RaldeLia.OutputDataset : End Class
End Class
Partial Public NotInheritable Class clsGeneral
    Public Shared ReadOnly check_TableExists As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    ''' <summary>
    ''' clsGeneral.OutputName and [Module].[Module].OutputName are separate nested types, though
    ''' both inherit OutputDataset.
    ''' </summary>
    Public Class OutputName : Inherits Global.RaldeLia.OutputDataset : End Class
    Public Shared Function SaveFeatureClass(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
End Class
Partial Public NotInheritable Class clsGeneralFunctions
    Public Class clsTableFields : Inherits Global.RaldeLia.OutputDataset : End Class
    ''' <summary>
    ''' Example: "C:\out\roads.shp" chosen in the dialog keeps one extension, since SetPath adds
    ''' ".shp" only when it is missing.
    ''' </summary>
    Public Shared Function pPathSHP(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    ''' <summary>
    ''' pReplaceSHPFile removes the .shp.xml and index files too, not just the .shp, so no file of
    ''' the old dataset is left beside a new one.
    ''' </summary>
    Public Shared ReadOnly pReplaceSHPFile As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
End Class
Partial Public NotInheritable Class clsGlobal
    ''' <summary>
    ''' DeleteTable removes each part independently, and .dbf is among them, so a lone name.dbf with
    ''' no .shp beside it is removed as well.
    ''' </summary>
    Public Shared ReadOnly DeleteTable As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    Public Shared Function getFileSelectRes(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Class GxTable : Inherits Global.RaldeLia.OutputDataset : End Class
End Class
Partial Public NotInheritable Class ClsMain
    Public Class ClsUserDefinedName : Inherits Global.RaldeLia.OutputDataset : End Class
    ''' <summary>
    ''' On True, the record's classReplace tells the caller whether an existing file of that name is
    ''' to be replaced.
    ''' </summary>
    Public Shared Function SaveLayer(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Class udtFeatureClass : Inherits Global.RaldeLia.OutputDataset : End Class
    ''' <summary>
    ''' verifyClassName deletes rather than checks; the name serves only to form the file paths.
    ''' </summary>
    Public Shared ReadOnly verifyClassName As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
End Class
Partial Public NotInheritable Class ELTools
    ''' <summary>
    ''' CheckExistenceGeoDataset looks for a .shp file only, so a folder named like the dataset
    ''' gives False.
    ''' </summary>
    Public Shared ReadOnly CheckExistenceGeoDataset As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    Public Class ClassInfo : Inherits Global.RaldeLia.OutputDataset : End Class
    Public Shared Function ET_FindLayerFeatureClass(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
End Class
Partial Public NotInheritable Class ET_FN
    Public Shared ReadOnly ET_CheckClassExist As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    Public Shared Function ETGW_StandardFeatureClassSaveFileDialog(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Class GeoDataStructureNames : Inherits Global.RaldeLia.OutputDataset : End Class
End Class
Partial Public NotInheritable Class ET_General
    Public Class ArcGISCatalogDialog : Inherits Global.RaldeLia.OutputDataset : End Class
    Public Shared ReadOnly doesTableExist As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    Public Shared Function ET_UI_SaveFileDialog(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
End Class
Partial Public NotInheritable Class ETGlobals
    ''' <summary>
    ''' CanReplaceOutput answers after deleting: True means the way is clear, False that some part
    ''' could not be removed and may still be in place.
    ''' </summary>
    Public Shared ReadOnly CanReplaceOutput As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    Public Class ETShapeOut : Inherits Global.RaldeLia.OutputDataset : End Class
    Public Shared Function GetSaveLocation(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
End Class
Partial Public NotInheritable Class ETWGDB_Module
    Public Shared Function getNewDataBrowserByCaption(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Class structGDBBrowser : Inherits Global.RaldeLia.OutputDataset : End Class
    ''' <summary>
    ''' verify_replace_and_message_for_Shape shows no message and asks nothing; the replace
    ''' question, if any, was the dialog's OverwritePrompt.
    ''' </summary>
    Public Shared ReadOnly verify_replace_and_message_for_Shape As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
End Class
Partial Public NotInheritable Class General
    Public Shared Function ChooseFeatureClass(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Public Shared ReadOnly ExistFeatureClass As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    Public Class FeatureClassInfo : Inherits Global.RaldeLia.OutputDataset : End Class
End Class
Partial Public NotInheritable Class GeneralFunctions
    ''' <summary>
    ''' GeneralFunctions.DeleteFeatureClass, Module1.DeleteFeatureClass and the module-level
    ''' DeleteFeatureClass are three fields that behave alike; which one a call reaches depends on
    ''' the prefix or scope it is written in.
    ''' </summary>
    Public Shared ReadOnly DeleteFeatureClass As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    Public Class OutputParameters : Inherits Global.RaldeLia.OutputDataset : End Class
    ''' <summary>
    ''' GeneralFunctions.SelectOutputClass, modGlobalWizard.SelectOutputClass and
    ''' OutputTools.SelectOutputClass are one dialog under three containers.
    ''' </summary>
    Public Shared Function SelectOutputClass(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
End Class
Partial Public NotInheritable Class GeneralModule
    Public Shared ReadOnly ET_CheckFeatureClassExist As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    Public Shared Function ET_OpenArcMapOutputDialog(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
End Class
Partial Public NotInheritable Class gModule
    ''' <summary>
    ''' Example: ("D:\data", "wells", "Shapefile") is True when D:\data\wells.shp exists, whatever
    ''' the third argument holds.
    ''' </summary>
    Public Shared ReadOnly existFile As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    Public Shared Function Save_File_GP(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
End Class
Partial Public NotInheritable Class GPGeodatabase
    ''' <summary>
    ''' isIn is the same existence test, and the category argument, even Nothing, plays no part.
    ''' </summary>
    Public Shared ReadOnly isIn As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
End Class
Partial Public NotInheritable Class modGlobalWizard
    ''' <summary>
    ''' CheckOverwrite performs the overwrite's deletion at once; calling it only to ask would
    ''' remove the files.
    ''' </summary>
    Public Shared ReadOnly CheckOverwrite As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    Public Class OutputClassInfo : Inherits Global.RaldeLia.OutputDataset : End Class
    Public Shared Function SelectOutputClass(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
End Class
Partial Public NotInheritable Class modGXDialog
    ''' <summary>
    ''' SelectPolygonFeatureClassET offers shapefiles of any geometry; no shape type is checked
    ''' here.
    ''' </summary>
    Public Shared Function SelectPolygonFeatureClassET(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
End Class
Partial Public NotInheritable Class modShapefile
    ''' <summary>
    ''' A delegate field named Exists is invoked with arguments, as modShapefile.Exists(path, name,
    ''' category), which runs the lambda and so OutputDataset.Exists.
    ''' </summary>
    Public Shared ReadOnly Exists As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
End Class
Namespace RaldeLia
    ' StationPointsWizard reaches this as RaldeLia.Module1 (with the application as pApp).
    Partial Public NotInheritable Class Module1
        Public Shared ReadOnly DeleteFeatureClass As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
        Public Shared Function ETSaveFeatureClassDlg(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
            ' On cancel this returns False and leaves record untouched, so a wizard's earlier
            ' choice survives a cancelled second dialog.
            Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
        End Function
        ''' <summary>
        ''' pApp returns m_application typed as Object, so members used on it are bound at run time.
        ''' </summary>
        Public Shared ReadOnly Property pApp As Object
            Get
                Return Global.RaldeLia.m_application
            End Get
        End Property
    End Class
End Namespace
Partial Public NotInheritable Class ModuleMain
    Public Class OutputInfo : Inherits Global.RaldeLia.OutputDataset : End Class
End Class
Partial Public NotInheritable Class OutputTools
    Public Shared ReadOnly DeleteExistingClass As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    Public Class OutputClassInfo : Inherits Global.RaldeLia.OutputDataset : End Class
    Public Shared Function SelectOutputClass(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
End Class
Partial Public NotInheritable Class TorvaRiaWolf
    Partial Public NotInheritable Class cFileGDB
        ''' <summary>
        ''' Nested twice, so it is reached as TorvaRiaWolf.cFileGDB.gp_DataShape; whatever the
        ''' container's name says, the dialog offers shapefiles only.
        ''' </summary>
        Public Shared Function gp_DataShape(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
            Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
        End Function
    End Class
End Class
Partial Public NotInheritable Class Utilities
    Public Shared ReadOnly DeleteExistingClass As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    ''' <summary>
    ''' Utilities.Layer is an output record holding paths, names and flags only; it carries no map
    ''' layer.
    ''' </summary>
    Public Class Layer : Inherits Global.RaldeLia.OutputDataset : End Class
    Public Shared Function OpenSaveDialogBox_gdb_shape(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
    End Function
    Partial Public NotInheritable Class WizardFunctions
        Public Shared ReadOnly Property ThisApplication As Object
            Get
                ' ThisApplication returns RaldeLia.m_application, the same value as Module1.pApp,
                ' and is also typed as Object.
                Return Global.RaldeLia.m_application
            End Get
        End Property
        Public Shared ReadOnly DeleteDataset As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
        Public Shared Function FileFormat(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
            ' FileFormat offers no format choice; the filter lists shapefiles only.
            Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
        End Function
        Public Class OutputFile : Inherits Global.RaldeLia.OutputDataset : End Class
    End Class
End Class
Partial Public NotInheritable Class WizardStCtrlClasses
    Public Class stClassSelect : Inherits Global.RaldeLia.OutputDataset : End Class
End Class
Namespace RaldeLia
    ''' <summary>
    ''' AcSelec sits directly in RaldeLia, so code in that namespace names it without a prefix.
    ''' </summary>
    Public Class AcSelec : Inherits Global.RaldeLia.OutputDataset : End Class
    Partial Public NotInheritable Class ET
        ''' <summary>
        ''' Being Partial, these join the ET members declared with GetName and GPTools, so all of
        ''' them are reached as ET.xxx.
        ''' </summary>
        Public Shared Function ETSelectShapefile(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
            Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
        End Function
        ''' <summary>
        ''' ET.ResultClassInfo and the top-level ResultClassInfo are different types.
        ''' </summary>
        Public Class ResultClassInfo : Inherits Global.RaldeLia.OutputDataset : End Class
        Partial Public NotInheritable Class AppFRMW
            Public Class FRMWOutputLayer : Inherits Global.RaldeLia.OutputDataset : End Class
            Public Shared Function SelectOutputFeatureClass(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
                Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
            End Function
        End Class
    End Class
    Partial Public NotInheritable Class modFunctions
        Public Class EditObjectName : Inherits Global.RaldeLia.OutputDataset : End Class
        ''' <summary>
        ''' ShapeFileExists and Exist in modFunctions are the same test; both give True for an
        ''' existing name.shp.
        ''' </summary>
        Public Shared ReadOnly ShapeFileExists As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
        ''' <summary>
        ''' addFgdbChildWS creates no workspace; it fills the record from a shapefile path.
        ''' </summary>
        Public Shared Function addFgdbChildWS(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
            Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
        End Function
        Public Class DatasetTarget : Inherits Global.RaldeLia.OutputDataset : End Class
        Public Shared ReadOnly Exist As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
    End Class
    Partial Public NotInheritable Class clsGWTool_GeneralVariables
        Public Class DataLayer : Inherits Global.RaldeLia.OutputDataset : End Class
    End Class
    Partial Public NotInheritable Class modETGlobal
        Public Class typeETCreatedOutput : Inherits Global.RaldeLia.OutputDataset : End Class
    End Class
    Partial Public NotInheritable Class modToolsArc
        Public Shared Function browseGDBClass(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
            ' On True, the record's category is "Shapefile", because SetPath sets it for every
            ' choice.
            Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
        End Function
        ''' <summary>
        ''' overWriteFeatureClass removes only the old files; writing the new ones is left to the
        ''' caller.
        ''' </summary>
        Public Shared ReadOnly overWriteFeatureClass As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
    End Class
    Partial Public NotInheritable Class [Module]
        Partial Public NotInheritable Class [Module]
            Public Shared Function DoSaveFeature(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
                Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
            End Function
            Public Class OutputName : Inherits Global.RaldeLia.OutputDataset : End Class
            ''' <summary>
            ''' checkOutShapeISempty deletes the dataset; True then means no file of it remains, not
            ''' that it held no shapes.
            ''' </summary>
            Public Shared ReadOnly checkOutShapeISempty As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
        End Class
    End Class
    Partial Public NotInheritable Class Tools
        Partial Public NotInheritable Class DataSources
            Public Shared Function BrowseOutput(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
                Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
            End Function
            Public Class DatasetInfo : Inherits Global.RaldeLia.OutputDataset : End Class
            ''' <summary>
            ''' Tools.DataSources.DeleteDataset and Utilities.WizardFunctions.DeleteDataset behave
            ''' alike; a caller picks one by its prefix.
            ''' </summary>
            Public Shared ReadOnly DeleteDataset As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
        End Class
    End Class
End Namespace
Namespace VelriVan
    Partial Public NotInheritable Class DataUtil
        ''' <summary>
        ''' VelriVan is its own namespace, so its types reach OutputDataset through Global.RaldeLia.
        ''' </summary>
        Public Class browseFromListColl : Inherits Global.RaldeLia.OutputDataset : End Class
        Public Shared ReadOnly MyDeleteClass As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Delete(path, name, category)
        ''' <summary>
        ''' Example: if the user cancels, record keeps its old value, Nothing included, and the call
        ''' returns False.
        ''' </summary>
        Public Shared Function saveFileDialog(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
            Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
        End Function
    End Class
    Partial Public NotInheritable Class TorvaRiaWizInline
        Public Class clsPathInfo : Inherits Global.RaldeLia.OutputDataset : End Class
    End Class
End Namespace

Namespace RaldeLia
    ' PointsToPointsZMWizard names its save dialog GetFileName, a name the clean tools read as a path's file name.
    Partial Class PointsToPointsZMWizard
        ''' <summary>
        ''' Private Shared, so only PointsToPointsZMWizard's own code reaches it, and there it is
        ''' found before any GetFileName of an outer scope.
        ''' </summary>
        Private Shared Function GetFileName(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
            Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
        End Function
    End Class
    ' BuildTINWizard reaches its output record, save dialog and existence check as App.xxx, a name
    ' another wizard reads as the application: they live in the wizard's own scope.
    Partial Class BuildTINWizard
        Friend NotInheritable Class App
            Public Class ClassToReturn : Inherits Global.RaldeLia.OutputDataset : End Class
            ''' <summary>
            ''' Being Friend, App lets code outside BuildTINWizard reach this check as
            ''' BuildTINWizard.App.ExistsShape.
            ''' </summary>
            Public Shared ReadOnly ExistsShape As Func(Of Object, Object, Object, Boolean) = Function(path, name, category) Global.RaldeLia.OutputDataset.Exists(path, name, category)
            ''' <summary>
            ''' Called with a ClassToReturn variable that is still Nothing, Choose creates the
            ''' record on OK.
            ''' </summary>
            Public Shared Function DoSaveFileDialog(Of T As {Global.RaldeLia.OutputDataset, New})(ByVal title As Object, ByRef record As T, ByVal owner As Object) As Boolean
                Return Global.RaldeLia.OutputDataset.Choose(CStr(title), record, owner)
            End Function
        End Class
    End Class
End Namespace
