' Runs as an AutoCAD extension application that loads a shared, sorted list of steel entries from
' the embedded bitmap resources and watches pickfirst selection changes. Initialize builds the
' list and attaches the selection handler to the active document, and to each document that is
' activated later. When the selection holds exactly one steel block reference or one tagged curve,
' the handler reads its steel data. It then passes that data and the object's id to the shared
' TaoThepWPF window in MyCommands and shows the palette set.
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.Runtime
Imports System.Resources
Imports System.Drawing
Imports System.Globalization
Imports Autodesk.Windows
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports vallavan.CadConst.Tao_thep
Imports vallavan.VHH
Imports vallavan.Tao_Thep

Imports Autodesk.AutoCAD.Windows
Imports Autodesk.Windows.ToolBar
Imports Autodesk.AutoCAD.Internal

Namespace Tao_Thep

Public Class MyPlugin
    Implements IExtensionApplication
    ''' <summary>
    ''' Filled once by GetSteelInfos and kept for the session, sorted by the number taken from each
    ''' key.
    ''' </summary>
    Public Shared SteelInfos As New List(Of SteelInfor)
    ''' <summary>
    ''' Id of the object accepted by the last selection change, or Null; the handler resets it on
    ''' every change.
    ''' </summary>
    Private Shared SelectedSet As ObjectId = ObjectId.Null


    Public Shared SyncPros As New Dictionary(Of String, System.Windows.Controls.TextBox)
    ''' <summary>
    ''' Called when AutoCAD is starting the user's application.
    ''' Place your own initialization code in this callback
    ''' instead of in the default constructor.
    ''' </summary>
    Sub Initialize() Implements IExtensionApplication.Initialize
        Dim doc As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager

        ' Runs before any handler is attached, so the list is ready before the first selection is
        ' processed.
        GetSteelInfos()
        If doc.MdiActiveDocument IsNot Nothing Then
            ' Removing before adding keeps the handler from being attached twice, which would make
            ' it run twice for each selection change.
            RemoveHandler doc.MdiActiveDocument.ImpliedSelectionChanged, AddressOf Doc_ImpliedSelectionChanged

            AddHandler doc.MdiActiveDocument.ImpliedSelectionChanged, AddressOf Doc_ImpliedSelectionChanged
        End If


        ' The handler above covers only the document active at load, so each document activated
        ' later gets the same handler here.
        AddHandler doc.DocumentActivated, Sub(s As Object, e As DocumentCollectionEventArgs)
                                              Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
                                              If docs IsNot Nothing AndAlso docs.MdiActiveDocument IsNot Nothing Then
                                                 
                                                  RemoveHandler doc.MdiActiveDocument.ImpliedSelectionChanged, AddressOf Doc_ImpliedSelectionChanged

                                                  AddHandler doc.MdiActiveDocument.ImpliedSelectionChanged, AddressOf Doc_ImpliedSelectionChanged
                                              End If

                                          End Sub
    End Sub

    ''' <summary>
    ''' Called when AutoCAD is about to terminate the user's
    ''' application.  Place your own cleanup code in this callback
    ''' instead of in the default destructor.
    ''' </summary>
    Sub Terminate() Implements IExtensionApplication.Terminate

    End Sub
    ''' <summary>
    ''' Does nothing when the list already has entries, so repeated calls never add duplicates; the
    ''' count is printed either way.
    ''' </summary>
    Shared Sub GetSteelInfos()
        If SteelInfos.Count = 0 Then
            ' The two True arguments create the resource set if needed and fall back to parent
            ' cultures.
            Dim resourceSet As System.Resources.ResourceSet = My.Resources.ResourceManager.GetResourceSet(System.Globalization.CultureInfo.CurrentUICulture, True, True)
            If resourceSet Is Nothing Then Return
            Dim dictCache As New Dictionary(Of String, System.Drawing.Bitmap)
            For Each resource As System.Collections.DictionaryEntry In resourceSet
                If (TypeOf (resource.Value) Is System.Drawing.Bitmap) Then

                    Dim key As String = resource.Key.ToString
                    ' Only bitmaps whose key contains "TH_" become steel entries; the block name
                    ' swaps underscores for dots, so key "TH_1" gives block "TH.1".
                    If key.Contains("TH_") Then
                        SteelInfos.Add(New SteelInfor() With {
                                       .Key = resource.Key.ToString,
                                       .Image = DirectCast(resource.Value, Bitmap),
                                       .Block = resource.Key.ToString.Replace("_", ".")
                                       })
                    Else
                        dictCache.Add(resource.Key.ToString, DirectCast(resource.Value, System.Drawing.Bitmap))


                    End If

                End If
            Next
            ' Reorders the list by the integer Maths.ToInt derives from each key's GetIncrement
            ' value, with 0 passed as the second argument.
            SteelInfos = (From x In SteelInfos Order By Maths.ToInt(x.Key.GetIncrement, 0)).ToList

        End If
        EDs.Princ("SteelInfos: " & SteelInfos.Count, "")

    End Sub

    Private Shared Sub Doc_ImpliedSelectionChanged(
                sender As Object,
                e As EventArgs)
        EDs.Princ(GetType(MyPlugin).FullName & " Doc_ImpliedSelectionChanged", "")

        ' Only a Document sender can be queried for its implied selection; anything else is logged
        ' and ignored.
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = TryCast(sender, Autodesk.AutoCAD.ApplicationServices.Document)
        If doc Is Nothing Then
            EDs.Princ("doc=null", "")
            Return
        End If

        Dim psr As PromptSelectionResult = Nothing
        ' SelectImplied can throw an AutoCAD runtime exception; it is caught, psr stays Nothing
        ' and no window is shown.
        Try
            psr = doc.Editor.SelectImplied

        Catch ee As Autodesk.AutoCAD.Runtime.Exception
            EDs.Princ("Autodesk.AutoCAD.Runtime.Exception ee" & ee.Message, "")

        End Try
        EDs.Princ(GetType(MyPlugin).FullName & " psr=" & If(psr Is Nothing, "", psr.ToString), "")
        ' Starts as an empty entry, which is replaced only when a matching object is found.
        Dim st As New SteelInfor
        SelectedSet = ObjectId.Null
        If psr IsNot Nothing AndAlso psr.Status = PromptStatus.OK Then
            Dim ids() = psr.Value.GetObjectIds
            ' Only a single selected object is handled; any other count is just printed.
            If ids.Length = 1 Then
                SelectedSet = ids.FirstOrDefault

                Using tr As Transaction = Curs.Start(Nothing)
                    Dim ent As Entity = TryCast(tr.GetObject(SelectedSet, OpenMode.ForRead), Entity)
                    Dim br As BlockReference = TryCast(ent, BlockReference)
                    Dim curve As Curve = TryCast(ent, Curve)
                    Dim btname = br.RealName
                    ' Block references whose real name contains "TH." match the block names built
                    ' from the "TH_" resources.
                    If br IsNot Nothing AndAlso btname.Any("TH.") Then
                        SelectedSet = br.ObjectId
                        Dim st1 = SteelInfor.ReadFrom(br)
                        st = If(btname.Any("TH."), New SteelInfor(br, st1.CauKien), New SteelInfor(br, st1.CauKien, "1", btname))
                        EDs.Princ("Found st=" & st.CauKien & " " & st.Block & " " & st.Key, "")
                    ElseIf curve IsNot Nothing AndAlso ent.GetXDataForApplication("MIVELIA.VHH.TTH") IsNot Nothing Then
                        st = SteelInfor.ReadFrom(curve)
                    Else
                        ' Any other object clears the id, so the window is not opened for it.
                        SelectedSet = ObjectId.Null
                    End If
                    tr.Commit()
                End Using

                If SelectedSet <> ObjectId.Null Then
                    ' The window is created lazily on the first match and reused for later
                    ' selections.
                    If MyCommands.taothepwpf Is Nothing Then
                        MyCommands.taothepwpf = New TaoThepWPF
                    End If
                    ' The steel data is loaded first, then the window gets the id of the object it
                    ' came from.
                    MyCommands.taothepwpf.ReadSteel(st)
                    MyCommands.taothepwpf.ObjectId = SelectedSet
                    MyCommands.ShowFGCPaletteSet()

                End If

            Else
                EDs.Princ("ids=" & ids.Length, "")
            End If

        End If

    End Sub


End Class


End Namespace
