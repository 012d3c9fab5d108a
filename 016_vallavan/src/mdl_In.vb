' Batch-plots rectangular regions of the active drawing, each marked by a diagonal line on a
' dedicated non-plotting layer, and keeps the plot settings between sessions. Create_Ploter_Layer
' makes that marker layer. Plot_Progress either collects the windows from marker lines through
' Get_Window_List and Get_Window_List_From_SelectionSet, or takes them from SYS_Window_List. It
' then orders them into rows with Sap_Xep_Window_List and sends each one to Plot_Progress_Ex,
' which also reads the orientation mode from SYS_Config_in. That configuration is stored as a
' fixed-length record in Data\Config.in beside the assembly. Get_Media_List must run before
' Return_Canonical_Media_FullName_by_ShowName, because the lookup reads the table it fills.
Option Strict Off

Imports ACadApplication = Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports Autodesk.AutoCAD.ApplicationServices 'AcadApp

Imports Autodesk.AutoCAD.DatabaseServices 'AcadDb

Imports Autodesk.AutoCAD.DatabaseServices.OpenMode
Imports Autodesk.AutoCAD.EditorInput 'AcadEd
Imports Autodesk.AutoCAD.Geometry 'AcadGe
Imports Autodesk.AutoCAD.Colors 'AcadCm
Imports Autodesk.AutoCAD.PlottingServices 'AcadPs
Imports Autodesk.AutoCAD.Runtime 'AcadLm

Imports System
Imports System.IO
Imports System.IO.File
Imports System.Collections.Specialized
Imports System.Runtime.InteropServices

Module mdl_In

    ''' <summary>
    ''' P/Invoke binding to the native acedTrans coordinate transform in accore.dll, called with
    ''' Cdecl. The point and result are three-element arrays, and the two IntPtr arguments are
    ''' resbufs that name the source and target coordinate systems.
    ''' </summary>
    <DllImport("accore.dll", EntryPoint:="acedTrans", CallingConvention:=CallingConvention.Cdecl)>
    Private Function acedTrans(ByVal point As Double(), ByVal fromRb As IntPtr, ByVal toRb As IntPtr, ByVal disp As Integer, ByVal result As Double()) As Integer
    End Function

    ''' <summary>
    ''' Holds the settings that Save_Config_in writes, that Load_Config_in or Config_Default_in
    ''' fill, and whose D_Huong_Kho_Giay field chooses the rotation in Plot_Progress_Ex.
    ''' </summary>
    Public SYS_Config_in As CONFIG_INFO_in

    ''' <summary>
    ''' Names the marker layer in three places: Create_Ploter_Layer creates it, the selection filter
    ''' in Get_Window_List uses it, and the per-entity check in Get_Window_List_From_SelectionSet
    ''' tests it.
    ''' </summary>
    Public Const SYS_L_Plotter = "LA.IN"
    ''' <summary>
    ''' Supplies the windows that Plot_Progress plots when automatic region detection is off.
    ''' Sap_Xep_Window_List sorts this list in place in that case.
    ''' </summary>
    Public SYS_Window_List As New ArrayList

    Public SYS_GET_OUT_in As Boolean

    Public SYS_File_List(1000) As String
    Public SYS_File_Temp_List(1000) As String
    Public SYS_Canonical_Media_List() As CANONICAL_MEDIA_INFO
    Public SYS_Canonical_Media_Num As Integer
    Public SYS_File_List_Num As Integer
    Public SYS_File_Temp_List_Num As Integer

    ''' <summary>
    ''' The three orientation modes stored in CONFIG_INFO_in.D_Huong_Kho_Giay: 1 picks the rotation
    ''' from each window's shape, 2 forces 0 degrees, and 3 forces 90 degrees.
    ''' </summary>
    Public SYS_ID_HUONG_KHO_GIAY_01_AUTO As Integer = 1
    Public SYS_ID_HUONG_KHO_GIAY_02_0 As Integer = 2
    Public SYS_ID_HUONG_KHO_GIAY_03_90 As Integer = 3

    Public Sub Save_Config_in()
        Dim FFold As String
        Dim File_Config As String

        Dim Fi As Integer

        ' The returned folder always ends in a backslash, so the relative "Data\Config.in" can be
        ' appended directly.
        FFold = Return_App_Path_in()
        File_Config = FFold & "Data\Config.in"

        ' The old file is removed first, so the random-access file written below starts empty and
        ' holds only the new record 1.
        If Exists(File_Config) Then System.IO.File.Delete(File_Config)

        Fi = FreeFile()
        ' The record length is Len of the structure, and the VBFixedString attributes make that
        ' length fixed. The fields are written padded or truncated to 100, 100 and 50 characters.
        FileOpen(Fi, File_Config, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Write, , Len(SYS_Config_in))
        FilePut(Fi, SYS_Config_in, 1)
        FileClose(Fi)
    End Sub

    ''' <summary>
    ''' Loads the saved record into SYS_Config_in. If the file is missing, or any error occurs while
    ''' reading it, the defaults are used instead. The strings come back padded to their fixed
    ''' widths, which is why Plot_Progress_Ex trims names before it uses them.
    ''' </summary>
    Public Sub Load_Config_in()
        Dim FFold As String
        Dim File_Config As String
        Dim Fi As Integer

        FFold = Return_App_Path_in()

        File_Config = FFold & "Data\Config.in"
        Fi = FreeFile()
        If Not System.IO.File.Exists(File_Config) Then
            Config_Default_in()
        Else
            Try
                FileOpen(Fi, File_Config, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, , Len(SYS_Config_in))

                ' Record number -1 means the next record, which right after FileOpen is the first
                ' and only one.
                FileGet(Fi, SYS_Config_in, -1)
                FileClose(Fi)

                Exit Sub
            Catch ex As System.Exception
                FileClose(Fi)
                ' A file that cannot be read, for example a truncated one, is deleted so that the
                ' next load starts from defaults rather than failing again.
                System.IO.File.Delete(File_Config)
                Config_Default_in()
            End Try

        End If

    End Sub

    Public Sub Config_Default_in()
        ' Defaults: a named PDF plotter, A3 media, an A3 plot style table and automatic
        ' orientation.
        With SYS_Config_in
            .A_Ploter = "pdfFactory Pro"
            .B_MediaName = "A3"
            .C_Style_Sheet = "In A3.ctb"
            .D_Huong_Kho_Giay = SYS_ID_HUONG_KHO_GIAY_01_AUTO
        End With
    End Sub

    ''' <summary>
    ''' Writes an autoload entry for this assembly under the Applications key of the product's
    ''' registry root, opened from HKEY_CURRENT_USER.
    ''' </summary>
    Public Sub Registry_Me_To_AutoAppload()
        Dim RegKey As Microsoft.Win32.RegistryKey
        RegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(HostApplicationServices.Current.MachineRegistryProductRootKey)

        Dim Reg_App As Microsoft.Win32.RegistryKey
        Reg_App = RegKey.OpenSubKey("Applications", True)


        Dim AppName = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
        Dim AppFullPath = System.Reflection.Assembly.GetExecutingAssembly().Location
        Dim AppDesc = System.Reflection.Assembly.GetExecutingAssembly().GetName().FullName

        Dim SubK As Microsoft.Win32.RegistryKey

        Dim rnames() As String = Reg_App.GetSubKeyNames()

        ' Any existing subkey named after the assembly gets its LOADER path refreshed to the
        ' current assembly location.
        For Each skName As String In rnames
            If skName.Equals(AppName) Then
                SubK = Reg_App.OpenSubKey(skName, True)
                SubK.SetValue("LOADER", AppFullPath, Microsoft.Win32.RegistryValueKind.String)
                SubK.Close()
            End If
        Next

        ' When Applications has no value named AppName, CreateSubKey is called. That call opens
        ' the subkey if it already exists, so in that case the four entry values are rewritten.
        If Reg_App.GetValue(AppName) <> Nothing Then
        Else
            SubK = Reg_App.CreateSubKey(AppName)
            SubK.SetValue("DESCRIPTION", AppDesc, Microsoft.Win32.RegistryValueKind.String)
            SubK.SetValue("LOADCTRLS", 14, Microsoft.Win32.RegistryValueKind.DWord)
            SubK.SetValue("LOADER", AppFullPath, Microsoft.Win32.RegistryValueKind.String)
            SubK.SetValue("MANAGED", 1, Microsoft.Win32.RegistryValueKind.DWord)
            SubK.Close()
        End If

        Reg_App.Close()
        RegKey.Close()
    End Sub

    ''' <summary>
    ''' Selects the first item equal to tItem. If no item matches, the current selection is left
    ''' unchanged.
    ''' </summary>
    Public Sub Form_Select_Combo_by_Item_in(ByVal cboCombo As System.Windows.Forms.ComboBox, ByVal tItem As String)
        Dim i As Integer
        For i = 0 To cboCombo.Items.Count - 1
            ' With Option Strict Off, this compares the Object item to the string through late
            ' binding.
            If cboCombo.Items(i) = tItem Then
                cboCombo.SelectedIndex = i
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' The fixed string widths give every saved record the same size, which the random-access
    ''' FilePut and FileGet calls depend on.
    ''' </summary>
    Public Structure CONFIG_INFO_in
        <VBFixedString(100)> Public A_Ploter As String
        <VBFixedString(100)> Public B_MediaName As String
        <VBFixedString(50)> Public C_Style_Sheet As String
        Public D_Huong_Kho_Giay As Integer
    End Structure

    ''' <summary>
    ''' Swaps two values of any type through ByRef Object parameters. Sap_Xep_Window_List uses it to
    ''' exchange two array slots.
    ''' </summary>
    Public Sub Trao_Doi_Gia_Tri_in(ByRef Value_1, ByRef Value_2)
        Dim Value_Tam
        Value_Tam = Value_1
        Value_1 = Value_2
        Value_2 = Value_Tam
    End Sub

    Public Function Return_App_Path_in() As String
        Dim FFold As String
        ' The folder of the loaded plugin assembly is used, not the host process's working
        ' directory.
        FFold = System.Reflection.Assembly.GetExecutingAssembly().Location
        FFold = IO.Path.GetDirectoryName(FFold)
        If Microsoft.VisualBasic.Right(FFold, 1) <> "\" Then FFold = FFold & "\"

        Return FFold
    End Function

    ''' <summary>
    ''' Maps a localized media name to its canonical name using the 1-based table filled by
    ''' Get_Media_List. It returns "" when no entry matches. Only the argument is trimmed, and the
    ''' stored names are compared exactly.
    ''' </summary>
    Public Function Return_Canonical_Media_FullName_by_ShowName(ByVal ShowName As String) As String
        Dim Kq As String
        Dim Key As Integer

        Kq = ""
        For Key = 1 To SYS_Canonical_Media_Num
            If SYS_Canonical_Media_List(Key).B_ShowName = ShowName.Trim Then
                Return SYS_Canonical_Media_List(Key).A_OrgName
            End If
        Next

        Return Kq
    End Function

    Public Sub AutoCAD_Audit()
        MsgBox("Audit")

        Dim docCurrent As Document
        Dim ll As DocumentCollection
        docCurrent = ACadApplication.DocumentManager.MdiActiveDocument

    End Sub

    ''' <summary>
    ''' Prompts for a point in the active document. On Cancel it sets SYS_GET_OUT and returns the
    ''' default Point3d, which is the origin.
    ''' </summary>
    Public Function Get_Point_In(ByVal tText) As Point3d
        Dim Ptr As Point3d

        Dim docCurrent As Document
        Dim ele As Editor

        Dim opPoint As PromptPointOptions
        Dim rsPoint As PromptPointResult

        docCurrent = ACadApplication.DocumentManager.MdiActiveDocument
        opPoint = New PromptPointOptions("")

        opPoint.Message = vbLf & tText

        rsPoint = docCurrent.Editor.GetPoint(opPoint)
        Dim Po As Point3d = rsPoint.Value

        If rsPoint.Status = PromptStatus.Cancel Then
            SYS_GET_OUT = True
            Return Ptr
        End If

        SYS_GET_OUT = False
        Ptr = Po
        Return Ptr
    End Function

    ''' <summary>
    ''' Same as Get_Point_In, but the prompt draws a rubber-band line from the base point Po while
    ''' the user picks.
    ''' </summary>
    Public Function Get_Point_2(ByVal tText As String, ByVal Po As Point3d) As Point3d
        Dim Ptr As Point3d

        Dim docCurrent As Document
        Dim ele As Editor

        Dim opPoint As PromptPointOptions
        Dim rsPoint As PromptPointResult
        Dim RC As ResultBuffer

        docCurrent = ACadApplication.DocumentManager.MdiActiveDocument
        opPoint = New PromptPointOptions("")

        opPoint.Message = vbLf & tText
        opPoint.UseBasePoint = True
        opPoint.BasePoint = Po

        rsPoint = docCurrent.Editor.GetPoint(opPoint)
        Dim D2_Point As Point3d = rsPoint.Value

        If rsPoint.Status = PromptStatus.Cancel Then
            SYS_GET_OUT = True
            Return Ptr
        End If

        SYS_GET_OUT = False
        Ptr = D2_Point
        Return Ptr
    End Function

    ''' <summary>
    ''' Creates the marker layer only if it does not already exist, with ACI color 200. Marking it
    ''' non-plottable keeps the region lines out of every plot made from the drawing.
    ''' </summary>
    Public Sub Create_Ploter_Layer()
        ' Get the current document and database
        Dim acDoc As Document = ACadApplication.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' Start a transaction
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            ' Open the Layer table for read
            Dim acLyrTbl As LayerTable
            acLyrTbl = acTrans.GetObject(acCurDb.LayerTableId,
                                         OpenMode.ForRead)

            Dim sLayerName As String = SYS_L_Plotter

            ' The layer table is opened for read and upgraded only when a layer must be added, so
            ' repeated calls change nothing.
            If acLyrTbl.Has(sLayerName) = False Then
                Dim acLyrTblRec As New LayerTableRecord

                ' Assign the layer the ACI color 200 and a name
                acLyrTblRec.Color = Color.FromColorIndex(ColorMethod.ByAci, 200)
                acLyrTblRec.Name = sLayerName

                acLyrTblRec.IsPlottable = False

                ' Upgrade the Layer table for write
                acLyrTbl.UpgradeOpen()

                ' Append the new layer to the Layer table and the transaction
                acLyrTbl.Add(acLyrTblRec)
                acTrans.AddNewlyCreatedDBObject(acLyrTblRec, True)

            End If

            ' Save the changes and dispose of the transaction
            acTrans.Commit()

        End Using
    End Sub

    ''' <summary>
    ''' Adds a line to model space on tLayer, which must name an existing layer, such as the one
    ''' Create_Ploter_Layer makes. The Decimal coordinates are converted to Double for the points,
    ''' and Z is always 0.
    ''' </summary>
    Public Sub Add_Line_in(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tLayer As String)
        Dim Block_Temp As String
        Dim ListMes As String
        Dim ff As Integer
        Dim rtn As Integer

        ' A zero-length line is skipped, because it could never define a plot window.
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim acDoc As Document = ACadApplication.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' Start a transaction
        Using acT As Transaction = acCurDb.TransactionManager.StartTransaction()

            ' Open the Block Table
            Dim acBt As BlockTable = acT.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            ' Open the block table record - Model space -and append the new line
            Dim acBtr As BlockTableRecord = acT.GetObject(acBt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acLine As Line = New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))
            acLine.SetDatabaseDefaults()

            acLine.Layer = tLayer

            acBtr.AppendEntity(acLine)
            acT.AddNewlyCreatedDBObject(acLine, True)

            ' Save the new line to the database
            acT.Commit()

        End Using
    End Sub

    ''' <summary>
    ''' Returns the open document whose Name, its full path, equals File_Name exactly, comparing
    ''' case-sensitively. If none matches, Find_Done stays False and the active document is returned
    ''' instead.
    ''' </summary>
    Public Function Return_Doc_by_FileName(ByVal File_Name As String, ByRef Find_Done As Boolean) As Document
        Dim cDocMngr As DocumentCollection

        Dim cDoc As Document

        Dim DocCur As Document
        Dim Hoat_Dong As Document

        Find_Done = False

        cDocMngr = ACadApplication.DocumentManager
        Hoat_Dong = cDocMngr.MdiActiveDocument

        For Each DocCur In cDocMngr
            If DocCur.Name = File_Name Then
                Find_Done = True
                Return DocCur
            End If
        Next

        Return Hoat_Dong
    End Function
#Region "Ploter"
    ''' <summary>
    ''' Returns the plot device names reported by PlotSettingsValidator.Current as a 0-based
    ''' ArrayList. The list does not depend on the layout settings built above it.
    ''' </summary>
    Public Function Get_Ploter_List() As ArrayList
        Dim L1 As New ArrayList

        ' Get the current document and database, and start a transaction
        Dim acDoc As Document = ACadApplication.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acT As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acLayoutMgr As LayoutManager = LayoutManager.Current

            Dim acLayout As Layout = acT.GetObject(acLayoutMgr.GetLayoutId(acLayoutMgr.CurrentLayout), OpenMode.ForRead)

            Dim acPlInfo As New PlotInfo()
            acPlInfo.Layout = acLayout.ObjectId

            Dim acPlSetVdr As PlotSettingsValidator = PlotSettingsValidator.Current

            Dim acPlSet1 As New PlotSettings(acLayout.ModelType)
            acPlSet1.CopyFrom(acLayout)

            Dim strPlotDevicesList As StringCollection = acPlSetVdr.GetPlotDeviceList()

            For i As Integer = 1 To strPlotDevicesList.Count
                L1.Add(strPlotDevicesList(i - 1))
            Next

            Return L1
        End Using
    End Function

    ''' <summary>
    ''' Makes Ploter_Name the current plot configuration, refreshes its media, and rebuilds the
    ''' global canonical-to-local media table.
    ''' </summary>
    Public Sub Get_Media_List(ByVal Ploter_Name As String)
        PlotConfigManager.SetCurrentConfig(Ploter_Name)
        PlotConfigManager.RefreshList(RefreshCode.All)

        PlotConfigManager.CurrentConfig.RefreshMediaNameList()
        Dim strCanonicalMediaNames As StringCollection = PlotConfigManager.CurrentConfig.CanonicalMediaNames

        ' The array is sized Count+1, so it holds Count entries at indices 1 to Count. Index 0 is
        ' never used, which matches the 1-based loop in
        ' Return_Canonical_Media_FullName_by_ShowName.
        ReDim SYS_Canonical_Media_List(strCanonicalMediaNames.Count)
        SYS_Canonical_Media_Num = 0

        For i As Integer = 1 To strCanonicalMediaNames.Count
            ' In VB string comparison, Nothing equals "", so media with an empty canonical or
            ' local name are also skipped. SYS_Canonical_Media_Num counts only the kept entries.
            If (strCanonicalMediaNames(i - 1) <> Nothing) And (PlotConfigManager.CurrentConfig.GetLocalMediaName(strCanonicalMediaNames(i - 1)) <> Nothing) Then
                SYS_Canonical_Media_Num += 1
                SYS_Canonical_Media_List(SYS_Canonical_Media_Num).A_OrgName = strCanonicalMediaNames(i - 1)
                SYS_Canonical_Media_List(SYS_Canonical_Media_Num).B_ShowName = PlotConfigManager.CurrentConfig.GetLocalMediaName(strCanonicalMediaNames(i - 1))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the plot style table names known to the validator as a 0-based ArrayList.
    ''' Plot_Progress_Ex accepts one of these as Style_Sheet_Name.
    ''' </summary>
    Public Function Get_Style_Sheet_List() As ArrayList
        Dim L1 As New ArrayList

        ' Get the current document and database, and start a transaction
        Dim acDoc As Document = ACadApplication.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acT As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acLayoutMgr As LayoutManager = LayoutManager.Current

            Dim acLayout As Layout = acT.GetObject(acLayoutMgr.GetLayoutId(acLayoutMgr.CurrentLayout), OpenMode.ForRead)

            Dim acPlInfo As New PlotInfo()
            acPlInfo.Layout = acLayout.ObjectId

            Dim acPlSetVdr As PlotSettingsValidator = PlotSettingsValidator.Current

            Dim acPlSet1 As New PlotSettings(acLayout.ModelType)
            acPlSet1.CopyFrom(acLayout)

            Dim strLocales As StringCollection = acPlSetVdr.GetPlotStyleSheetList()


            For i As Integer = 1 To strLocales.Count
                L1.Add(strLocales(i - 1))
            Next

            Return L1
        End Using
    End Function

    ''' <summary>
    ''' Finds every marker line in the whole drawing without asking the user to pick. Get_Done is
    ''' True only when at least one usable window results.
    ''' </summary>
    Public Function Get_Window_List(ByRef Get_Done As Boolean) As ArrayList
        Dim L1 As New ArrayList

        ' Get the current document and database
        Dim acDoc As Document = ACadApplication.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Dim ed As Editor = ACadApplication.DocumentManager.MdiActiveDocument.Editor


        ' The filter is an AND group of two conditions: the layer must be LA.IN and the entity
        ' type must be LINE.
        Dim acTypValAr(3) As TypedValue

        acTypValAr.SetValue(New TypedValue(DxfCode.Operator, "<AND"), 0)
        acTypValAr.SetValue(New TypedValue(DxfCode.LayerName, SYS_L_Plotter), 1)
        acTypValAr.SetValue(New TypedValue(DxfCode.Start, "LINE"), 2)
        acTypValAr.SetValue(New TypedValue(DxfCode.Operator, "AND>"), 3)

        Dim acSelFtr As New SelectionFilter(acTypValAr)
        Dim rssel As PromptSelectionResult = ed.SelectAll(acSelFtr)


        ' SelectAll reports a non-OK status when nothing matches, so an empty drawing ends up
        ' here.
        If rssel.Status <> PromptStatus.OK Then
            Get_Done = False
            Return L1
        End If

        Dim SET_LIST As SelectionSet = rssel.Value

        L1 = Get_Window_List_From_SelectionSet(SET_LIST)

        ' Every matching line can still be rejected, for example if all of them are horizontal or
        ' vertical, so an empty result is checked separately.
        If L1.Count = 0 Then
            Get_Done = False
            Return L1
        End If

        Get_Done = True
        Return L1
    End Function

    ''' <summary>
    ''' Turns each diagonal marker line into a window whose corners are normalized. For example, a
    ''' line from (100,50) to (20,80) gives A_P1 (20,50) and B_P2 (100,80).
    ''' </summary>
    Public Function Get_Window_List_From_SelectionSet(ByVal acSSet As SelectionSet) As ArrayList
        Dim L1 As New ArrayList

        Dim acDoc As Document = ACadApplication.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Dim ed As Editor = ACadApplication.DocumentManager.MdiActiveDocument.Editor

        ' If the prompt status is OK, objects were selected
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            For Each acSSObj As SelectedObject In acSSet


                Dim acEnt As Entity = acTrans.GetObject(acSSObj.ObjectId,
                                    OpenMode.ForRead)

                ' Only entities whose runtime type is exactly Line pass, so the cast to Line below
                ' holds.
                If acEnt.GetType().Name = "Line" = False Then Continue For
                If acEnt.Layer <> SYS_L_Plotter Then Continue For

                Dim Line_Cur As Line = acEnt
                Dim P1 As Point3d = Line_Cur.StartPoint
                Dim P2 As Point3d = Line_Cur.EndPoint
                ' A horizontal or vertical line would give a window with zero width or height, so
                ' it is ignored.
                If P1.X = P2.X Or P1.Y = P2.Y Then Continue For

                Dim WInfo_in As WINDOW_INFO

                Dim PMin As Point2d = New Point2d(Math.Min(P1.X, P2.X), Math.Min(P1.Y, P2.Y))
                Dim PMax As Point2d = New Point2d(Math.Max(P1.X, P2.X), Math.Max(P1.Y, P2.Y))

                WInfo_in = New WINDOW_INFO(PMin, PMax)
                L1.Add(WInfo_in)
            Next

        End Using

        Return L1
    End Function

    ''' <summary>
    ''' A plot window in which A_P1 is the lower-left corner and B_P2 the upper-right, as
    ''' Get_Window_List_From_SelectionSet builds it. Sorting relies on this: it reads the top edge
    ''' from B_P2.Y and the left edge from A_P1.X.
    ''' </summary>
    Public Structure WINDOW_INFO
        Public A_P1 As Point2d
        Public B_P2 As Point2d

        Public Sub New(ByVal P1 As Point2d, ByVal P2 As Point2d)
            A_P1 = P1
            B_P2 = P2
        End Sub

        ''' <summary>
        ''' Converts both corners from UCS (resbuf code 1) to DCS (resbuf code 2) through acedTrans,
        ''' because the validator expects the plot window in display coordinates. A disp argument of
        ''' 0 makes acedTrans treat the input as a point rather than a displacement.
        ''' </summary>
        Public Function Convert_To_windowArea() As Extents2d
            Dim ptMin As Point3d = New Point3d(A_P1.X, A_P1.Y, 0)
            Dim ptMax As Point3d = New Point3d(B_P2.X, B_P2.Y, 0)

            Dim ResB1 As New ResultBuffer(New TypedValue(LispDataType.Int16, 1))
            Dim ResB2 As New ResultBuffer(New TypedValue(LispDataType.Int16, 2))

            Dim ptMinWCS As Double() = New Double(2) {}
            Dim ptMaxWCS As Double() = New Double(2) {}

            acedTrans(ptMin.ToArray(), ResB1.UnmanagedObject, ResB2.UnmanagedObject, 0, ptMinWCS)
            acedTrans(ptMax.ToArray(), ResB1.UnmanagedObject, ResB2.UnmanagedObject, 0, ptMaxWCS)

            Dim plotWindowArea As New Extents2d(ptMinWCS(0), ptMinWCS(1), ptMaxWCS(0), ptMaxWCS(1))

            Return plotWindowArea
        End Function


    End Structure

    ''' <summary>
    ''' Pairs a device's canonical media name, which the plot configuration needs, with its
    ''' localized name, which is what is shown for selection.
    ''' </summary>
    Public Structure CANONICAL_MEDIA_INFO
        Public A_OrgName As String
        Public B_ShowName As String
    End Structure


    ''' <summary>
    ''' Orders windows row by row, top to bottom, and left to right within a row, then writes them
    ''' back into the same ArrayList. The work is done in a 1-based array, so index 0 stays unused.
    ''' </summary>
    Public Sub Sap_Xep_Window_List(ByRef Window_List As ArrayList)
        Dim NumPrintWind As Integer
        NumPrintWind = Window_List.Count
        If NumPrintWind = 0 Then Exit Sub

        Dim PrintWindow(NumPrintWind) As WINDOW_INFO

        For i As Integer = 1 To NumPrintWind
            PrintWindow(i) = Window_List(i - 1)
        Next

        Dim hGioiHanHang As Decimal

        ' The row tolerance is one 12.5th of the first window's height. For example, a first
        ' window 250 units tall gives a tolerance of 20.
        hGioiHanHang = (PrintWindow(1).B_P2.Y - PrintWindow(1).A_P1.Y) / 12.5

        For i As Integer = 1 To NumPrintWind - 1
            For j As Integer = i + 1 To NumPrintWind
                ' A higher top edge moves earlier, so rows run from the top of the drawing
                ' downward.
                If PrintWindow(i).B_P2.Y < PrintWindow(j).B_P2.Y Then ' Sap xep hang
                    Trao_Doi_Gia_Tri_in(PrintWindow(i), PrintWindow(j))
                End If

                ' Windows whose tops differ by no more than the tolerance count as one row and are
                ' ordered by left edge. For example, with tops at 1000 and 990 and a tolerance of
                ' 20, the window at X 500 swaps behind the one at X 100.
                If Math.Abs(PrintWindow(i).B_P2.Y - PrintWindow(j).B_P2.Y) <= hGioiHanHang And (PrintWindow(i).A_P1.X > PrintWindow(j).A_P1.X) Then
                    Trao_Doi_Gia_Tri_in(PrintWindow(i), PrintWindow(j))
                End If
            Next
        Next

        Window_List.Clear()

        For i As Integer = 1 To NumPrintWind
            Window_List.Add(PrintWindow(i))
        Next
    End Sub

    'http://docs.autodesk.com/ACD/ObjectARX_Managed_API_2008_Developer_s_Guide/files/Programmer_x0027_s_Manual-_Publishing___Plotting.htm

    Public Sub Plot_Progress(ByVal Ploter_Name As String, ByVal Media_Name As String, ByVal Style_Sheet_Name As String, ByVal isTu_Dong_Chon_Vung_In As Boolean)
        ' When automatic mode is on, windows come from the marker lines, and plotting stops with a
        ' message if none are found. Otherwise the shared SYS_Window_List is used. The list is
        ' sorted before plotting, so pages come out in reading order.
        Dim Window_List As New ArrayList
        Dim Get_Done As Boolean

        If isTu_Dong_Chon_Vung_In Then
            Window_List = Get_Window_List(Get_Done)
            If Get_Done = False Then
                MsgBox("Không tìm thấy dấu hiệu của các vùng in!")
                Exit Sub
            End If
        Else
            Window_List = SYS_Window_List
        End If

        Sap_Xep_Window_List(Window_List)

        ' Plotting runs in the foreground, so each window's plot finishes before the next call to
        ' Plot_Progress_Ex checks ProcessPlotState.
        ACadApplication.SetSystemVariable("BACKGROUNDPLOT", 0)

        Dim NumPrintWind As Integer
        NumPrintWind = Window_List.Count

        Dim PrintWindow As WINDOW_INFO

        For i As Integer = 1 To NumPrintWind
            PrintWindow = Window_List(i - 1)

            Plot_Progress_Ex(Ploter_Name, Media_Name, Style_Sheet_Name, PrintWindow)
        Next
    End Sub

    ''' <summary>
    ''' Plots one window of the current layout to the given device, media and style sheet, fitted to
    ''' the page and centered. Media_Name must be a canonical name, such as one from
    ''' Return_Canonical_Media_FullName_by_ShowName.
    ''' </summary>
    Public Sub Plot_Progress_Ex(ByVal Ploter_Name As String, ByVal Media_Name As String, ByVal Style_Sheet_Name As String, ByVal windowArea As WINDOW_INFO)
        Dim acDoc As Document = ACadApplication.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acT As Transaction = acCurDb.TransactionManager.StartTransaction()


            Dim acLayoutMgr As LayoutManager = LayoutManager.Current

            Dim acLayout As Layout = Return_CurrentLayout()

            Dim acPlInfo As New PlotInfo()
            acPlInfo.Layout = acLayout.ObjectId

            ' The settings are a copy of the layout's, attached below only as overrides, so the
            ' layout stored in the drawing is not changed.
            Dim acPlSet As New PlotSettings(acLayout.ModelType)
            acPlSet.CopyFrom(acLayout)

            ' Set the plot window area

            Dim acPlSetVdr As PlotSettingsValidator = PlotSettingsValidator.Current

            acPlSetVdr.SetPlotWindowArea(acPlSet, windowArea.Convert_To_windowArea)

            ' Set to plot a Window from the PlotSettings object

            acPlSetVdr.SetPlotType(acPlSet,
                        Autodesk.AutoCAD.DatabaseServices.PlotType.Window)

            acPlSetVdr.SetCurrentStyleSheet(acPlSet, Style_Sheet_Name.Trim)

            acPlSetVdr.SetUseStandardScale(acPlSet, True)
            acPlSetVdr.SetStdScaleType(acPlSet, Autodesk.AutoCAD.DatabaseServices.StdScaleType.ScaleToFit)

            ' Center the plot
            acPlSetVdr.SetPlotCentered(acPlSet, True)


            ' Automatic Huong Giay
            Select Case SYS_Config_in.D_Huong_Kho_Giay
                ' In automatic mode, a window at least as wide as it is tall is rotated 90
                ' degrees. For example, 420 by 297 gives Degrees090, while 297 by 420 gives
                ' Degrees000. A value outside 1 to 3 leaves the rotation copied from the layout.
                Case SYS_ID_HUONG_KHO_GIAY_01_AUTO ' Dua dan theo phuong dung
                    Dim pMin As Point2d
                    pMin = windowArea.A_P1

                    Dim pMax As Point2d
                    pMax = windowArea.B_P2

                    If Math.Abs(pMax.X - pMin.X) >= Math.Abs(pMax.Y - pMin.Y) Then
                        acPlSetVdr.SetPlotRotation(acPlSet, Autodesk.AutoCAD.DatabaseServices.PlotRotation.Degrees090)
                    Else
                        acPlSetVdr.SetPlotRotation(acPlSet, Autodesk.AutoCAD.DatabaseServices.PlotRotation.Degrees000)
                    End If

                Case SYS_ID_HUONG_KHO_GIAY_02_0
                    acPlSetVdr.SetPlotRotation(acPlSet, Autodesk.AutoCAD.DatabaseServices.PlotRotation.Degrees000)

                Case SYS_ID_HUONG_KHO_GIAY_03_90
                    acPlSetVdr.SetPlotRotation(acPlSet, Autodesk.AutoCAD.DatabaseServices.PlotRotation.Degrees090)
            End Select

            ' Center the plot
            acPlSetVdr.SetPlotCentered(acPlSet, True)
            ' The names are trimmed because the configuration record stores them padded to fixed
            ' widths.
            acPlSetVdr.SetPlotConfigurationName(acPlSet, Ploter_Name.Trim, Media_Name.Trim)


            acPlInfo.OverrideSettings = acPlSet

            ' Validate the plot info
            Dim acPlInfoVdr As New PlotInfoValidator()
            ' MatchEnabled allows the validator to substitute a matching media size if the
            ' requested one does not fit the device exactly.
            acPlInfoVdr.MediaMatchingPolicy = MatchingPolicy.MatchEnabled

            acPlInfoVdr.Validate(acPlInfo)


            ' A window is sent only while no other plot is in progress. Otherwise it is passed
            ' over and nothing is reported.
            If Autodesk.AutoCAD.PlottingServices.PlotFactory.ProcessPlotState = ProcessPlotState.NotPlotting Then

                ' The engine calls must nest in this order: BeginPlot, BeginDocument, BeginPage,
                ' the graphics pair, EndPage, EndDocument and EndPlot. The dialog's OnBegin and
                ' OnEnd calls bracket each level in the same way.
                Using acPlEng As PlotEngine = PlotFactory.CreatePublishEngine()

                    ' Create a Plot Progress Dialog Box in order to view the plot progress.
                    Using acPlProgDlg As New Autodesk.AutoCAD.PlottingServices.PlotProgressDialog(False, 1, True)

                        ' Define the status messages to display when plotting
                        acPlProgDlg.PlotMsgString(PlotMessageIndex.DialogTitle) = "Plot Progress"
                        acPlProgDlg.PlotMsgString(PlotMessageIndex.CancelJobButtonMessage) = "Cancel Job"
                        acPlProgDlg.PlotMsgString(PlotMessageIndex.CancelSheetButtonMessage) = "Cancel Sheet"
                        acPlProgDlg.PlotMsgString(PlotMessageIndex.SheetSetProgressCaption) = "Sheet Set Progress"
                        acPlProgDlg.PlotMsgString(PlotMessageIndex.SheetProgressCaption) = "Sheet Progress"

                        ' Set the plot progress range
                        acPlProgDlg.LowerPlotProgressRange = 0
                        acPlProgDlg.UpperPlotProgressRange = 100
                        acPlProgDlg.PlotProgressPos = 0

                        ' Display the Plot Progress Dialog Box
                        acPlProgDlg.OnBeginPlot()
                        acPlProgDlg.IsVisible = True

                        ' Starts the plot by calling on the BeginPlot() method
                        acPlEng.BeginPlot(acPlProgDlg, Nothing)

                        ' BeginDocument is called for one copy with plotToFile set to False, so
                        ' the output goes to the device rather than to a file.
                        acPlEng.BeginDocument(acPlInfo, acDoc.Name, Nothing, 1, False, "")

                        ' Display information about the media being processed in 
                        ' the Plot Progress Dialog Box
                        acPlProgDlg.PlotMsgString(PlotMessageIndex.Status) = "Plotting: " + acDoc.Name + " - " + acLayout.LayoutName

                        ' Set the sheet progress range
                        acPlProgDlg.OnBeginSheet()

                        acPlProgDlg.LowerSheetProgressRange = 0
                        acPlProgDlg.UpperSheetProgressRange = 100
                        acPlProgDlg.SheetProgressPos = 0

                        ' Plot the sheet
                        Dim acPageInfo As New PlotPageInfo()
                        acPlEng.BeginPage(acPageInfo, acPlInfo, True, Nothing)

                        acPlEng.BeginGenerateGraphics(Nothing)
                        acPlEng.EndGenerateGraphics(Nothing)

                        ' Finish plotting the sheet
                        acPlEng.EndPage(Nothing)

                        ' Display that we are finished with the sheet.
                        acPlProgDlg.SheetProgressPos = 100
                        acPlProgDlg.OnEndSheet()

                        ' Finish plotting the document
                        acPlEng.EndDocument(Nothing)

                        ' Display that we are finished plotting
                        acPlProgDlg.PlotProgressPos = 100
                        acPlProgDlg.OnEndPlot()

                        ' Finish the plotting operation
                        acPlEng.EndPlot(Nothing)

                    End Using

                End Using

            End If

        End Using
    End Sub

    ''' <summary>
    ''' Looks up the current layout by name in the layout dictionary and opens it for read. It
    ''' returns Nothing if the name is missing or if any exception occurs.
    ''' </summary>
    Public Function Return_CurrentLayout() As Layout
        Dim acDoc As Document = ACadApplication.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' Start a new transaction
        Dim acLayout As Layout = Nothing
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction

            Try
                ' Grab the Layout dictionary for the current database
                Dim lays As DBDictionary = TryCast( _
                        acCurDb.LayoutDictionaryId.GetObject(OpenMode.ForRead),  _
                        DBDictionary)

                ' Test whether it contains our Layout
                If lays.Contains(LayoutManager.Current.CurrentLayout) Then

                    ' Read in the Layout object
                    acLayout = TryCast( _
                            lays(LayoutManager.Current.CurrentLayout).GetObject( _
                            OpenMode.ForRead), Layout)

                Else

                    acLayout = Nothing

                End If

                If acLayout Is Nothing Then

                    acLayout = Nothing

                End If
            Catch ex As System.Exception

            End Try
        End Using

        Return acLayout

    End Function
#End Region

End Module
