' Stores and applies the colors of ten fixed "LA.*" drawing layers in the active AutoCAD document.
' Colors are kept as "R,G,B" strings in the current user's registry. Save_RGB_NAME_Regedit writes
' them and CheckRegistryValueIsEmpty probes a value. SetLayerColor_SETUP reads the ten strings,
' creates or recolors the matching layers in one transaction, and commits. It then calls
' ChangeRGB_TO_ColorIndex, which replaces each of those layers' true colors with an indexed color
' in a second transaction.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Module mdl_SETUP
    Public Sub Save_RGB_NAME_Regedit(Name_Value As String, NoiDung As String)
        ' The full hive-qualified path is the same one SetLayerColor_SETUP reads from, so a name
        ' written here, such as "RGB_TD", is picked up by the next layer setup; SetValue creates
        ' the key if it does not exist yet.
        Dim RegistryKeyPath As String = ("HKEY_CURRENT_USER\Software\sxcad_altarix.com\mong_don")
        My.Computer.Registry.SetValue(RegistryKeyPath, Name_Value, NoiDung)
    End Sub
    ''' <summary>
    ''' Returns True only when the value exists and its text is non-empty; a missing key, a missing
    ''' value or an empty string all give False.
    ''' </summary>
    Public Function CheckRegistryValueIsEmpty(ByVal registryKeyPath As String, ByVal registryValueName As String) As Boolean

        ' Unlike the other methods, the path here is relative to HKEY_CURRENT_USER, so it must not
        ' include the hive name.
        Using registryKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(registryKeyPath)

        If registryKey IsNot Nothing Then
            Dim registryValueData As Object = registryKey.GetValue(registryValueName)

            If registryValueData IsNot Nothing AndAlso Not String.IsNullOrEmpty(registryValueData.ToString()) Then
                Return True
            End If
        End If
        End Using

        Return False
    End Function
    Sub SetLayerColor_SETUP()
        ' Any failing statement is skipped. A missing registry value, or one without three
        ' comma-separated parts, makes that color's assignment fail and leaves its slot unset, and
        ' the run continues with the remaining layers.
        On Error Resume Next
        Dim registryKeyPath As String = ("HKEY_CURRENT_USER\Software\sxcad_altarix.com\mong_don")

        Dim Doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = Doc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acLyrTbl As LayerTable
            acLyrTbl = acTrans.GetObject(acCurDb.LayerTableId,
                                            OpenMode.ForRead)

            ' Positions in this array must match LayerColor; the loop pairs them by the shared
            ' counter i.
            Dim LayerName(9) As String
            LayerName(0) = "LA.BT"
            LayerName(1) = "LA.DIM"
            LayerName(2) = "LA.DUT"
            LayerName(3) = "LA.KHAC"
            LayerName(4) = "LA.MC"
            LayerName(5) = "LA.TC"
            LayerName(6) = "LA.TD"
            LayerName(7) = "LA.TEXT"
            LayerName(8) = "LA.TEXT.MC"
            LayerName(9) = "LA.TRUC"

            Dim LayerColor(9) As Autodesk.AutoCAD.Colors.Color
            Dim delimArry As String = ","

            Dim RGB_BT As String = My.Computer.Registry.GetValue(registryKeyPath, "RGB_BT", Nothing)
            Dim valueArry_BT() As String = Split(RGB_BT, delimArry)
            ' Worked example: "255,128,0" splits into "255", "128" and "0", and CByte turns each
            ' into a byte, giving FromRgb(255,128,0). A part above 255 or a non-number fails in
            ' CByte.
            LayerColor(0) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(valueArry_BT(0).ToString()), CByte(valueArry_BT(1).ToString()), CByte(valueArry_BT(2).ToString()))

            Dim rgb_dim As String = My.Computer.Registry.GetValue(registryKeyPath, "RGB_DIM", Nothing)
            Dim valueArry_rgb_dim() As String = Split(rgb_dim, delimArry)
            LayerColor(1) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(valueArry_rgb_dim(0).ToString()), CByte(valueArry_rgb_dim(1).ToString()), CByte(valueArry_rgb_dim(2).ToString()))

            Dim RGB_DUT As String = My.Computer.Registry.GetValue(registryKeyPath, "RGB_DUT", Nothing)
            Dim valueArry_RGB_DUT() As String = Split(RGB_DUT, delimArry)
            LayerColor(2) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(valueArry_RGB_DUT(0).ToString()), CByte(valueArry_RGB_DUT(1).ToString()), CByte(valueArry_RGB_DUT(2).ToString()))

            Dim RGB_KHAC As String = My.Computer.Registry.GetValue(registryKeyPath, "RGB_KHAC", Nothing)
            Dim valueArry_RGB_KHAC() As String = Split(RGB_KHAC, delimArry)
            LayerColor(3) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(valueArry_RGB_KHAC(0).ToString()), CByte(valueArry_RGB_KHAC(1).ToString()), CByte(valueArry_RGB_KHAC(2).ToString()))

            Dim RGB_MC As String = My.Computer.Registry.GetValue(registryKeyPath, "RGB_MC", Nothing)
            Dim valueArry_RGB_MC() As String = Split(RGB_MC, delimArry)
            LayerColor(4) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(valueArry_RGB_MC(0).ToString()), CByte(valueArry_RGB_MC(1).ToString()), CByte(valueArry_RGB_MC(2).ToString()))

            Dim RGB_TC As String = My.Computer.Registry.GetValue(registryKeyPath, "RGB_TC", Nothing)
            Dim valueArry_RGB_TC() As String = Split(RGB_TC, delimArry)
            LayerColor(5) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(valueArry_RGB_TC(0).ToString()), CByte(valueArry_RGB_TC(1).ToString()), CByte(valueArry_RGB_TC(2).ToString()))


            Dim RGB_TD As String = My.Computer.Registry.GetValue(registryKeyPath, "RGB_TD", Nothing)
            Dim valueArry_RGB_TD() As String = Split(RGB_TD, delimArry)
            LayerColor(6) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(valueArry_RGB_TD(0).ToString()), CByte(valueArry_RGB_TD(1).ToString()), CByte(valueArry_RGB_TD(2).ToString()))

            Dim RGB_TEXT As String = My.Computer.Registry.GetValue(registryKeyPath, "RGB_TEXT", Nothing)
            Dim valueArry_RGB_TEXT() As String = Split(RGB_TEXT, delimArry)
            LayerColor(7) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(valueArry_RGB_TEXT(0).ToString()), CByte(valueArry_RGB_TEXT(1).ToString()), CByte(valueArry_RGB_TEXT(2).ToString()))

            Dim RGB_TEXT_MC As String = My.Computer.Registry.GetValue(registryKeyPath, "RGB_TEXT_MC", Nothing)
            Dim valueArry_RGB_TEXT_MC() As String = Split(RGB_TEXT_MC, delimArry)
            LayerColor(8) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(valueArry_RGB_TEXT_MC(0).ToString()), CByte(valueArry_RGB_TEXT_MC(1).ToString()), CByte(valueArry_RGB_TEXT_MC(2).ToString()))

            Dim RGB_TRUC As String = My.Computer.Registry.GetValue(registryKeyPath, "RGB_TRUC", Nothing)
            Dim valueArry_RGB_TRUC() As String = Split(RGB_TRUC, delimArry)
            LayerColor(9) = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(valueArry_RGB_TRUC(0).ToString()), CByte(valueArry_RGB_TRUC(1).ToString()), CByte(valueArry_RGB_TRUC(2).ToString()))

            Dim i As Integer = 0
            For Each lyr As String In LayerName

                ' Layers that are absent are created with the stored color, and existing ones are
                ' only recolored, so running setup twice does not duplicate layers.
                If Not acLyrTbl.Has(lyr) Then
                    ' Create our new layer table record...

                    Using acLyrTblRec As New LayerTableRecord()
                        ' ... and set its properties
                        acLyrTblRec.Name = lyr
                        acLyrTblRec.Color = LayerColor(i)

                        ' Add the new layer to the layer table
                        If Not acLyrTbl.IsWriteEnabled Then
                            ' Opening the same table id for write within this transaction upgrades
                            ' the table already held in acLyrTbl, which Add needs. The returned
                            ' reference is not kept.
                            acTrans.GetObject(acCurDb.LayerTableId,
                                              OpenMode.ForWrite)
                        End If

                        acLyrTbl.Add(acLyrTblRec)
                        ' Registers the new record with the transaction so it is committed
                        ' together with the table change.
                        acTrans.AddNewlyCreatedDBObject(acLyrTblRec, True)
                    End Using
                Else
                    Dim acLyrTblRec As LayerTableRecord
                    acLyrTblRec = acTrans.GetObject(acLyrTbl(lyr), OpenMode.ForWrite)

                    acLyrTblRec.Color = LayerColor(i)


                End If
                ' Advanced in both branches, so LayerColor(i) stays aligned with the current name.
                i = i + 1
            Next lyr

            ' Committed before the conversion below, because that method starts its own
            ' transaction and must see the RGB colors just written.
            acTrans.Commit()
        End Using
        ChangeRGB_TO_ColorIndex()
    End Sub
    Public Sub ChangeRGB_TO_ColorIndex()
        Dim Doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = Doc.Database
        Using AcTrans As Transaction = acCurDb.TransactionManager.StartTransaction

            Try
                Dim LayerTbl As LayerTable = AcTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)

                For Each LayerId As ObjectId In LayerTbl

                    Dim LayerTblRecord As LayerTableRecord = AcTrans.GetObject(LayerId, OpenMode.ForWrite)
                    ' Only the ten setup layers are converted. Every other layer is still opened
                    ' for write but left unchanged.
                    Select Case LayerTblRecord.Name
                        Case "LA.BT", "LA.DIM", "LA.DUT", "LA.KHAC", "LA.MC", "LA.TC", "LA.TD", "LA.TEXT", "LA.TEXT.MC", "LA.TRUC"
                            'Buoc 1: Lấy màu theo RGB chuyển thành AcadColorInd
                            'Buoc 2: Đổi màu ColorMethod từ ByColor sang ByAci và gắn nó từ buoc 1 có được
                            '-->Ket qua la LayerTblRecord.Color đổi thành AcadColorIndex
                            Dim ColorChange As Autodesk.AutoCAD.Colors.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(LayerTblRecord.Color.Red, LayerTblRecord.Color.Green, LayerTblRecord.Color.Blue)
                            ' ColorIndex of the RGB-built color supplies an index number. Storing
                            ' it with ByAci leaves the layer with an indexed color instead of the
                            ' original true color.
                            LayerTblRecord.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, ColorChange.ColorIndex)
                    End Select

                Next
                ' If any layer throws, Commit is skipped and disposing the transaction discards
                ' every conversion made so far, so the result is all layers converted or none.
                AcTrans.Commit()
            Catch ex As Exception
                ' The error is only shown to the user and not rethrown, so SetLayerColor_SETUP
                ' finishes with its RGB colors already committed.
                Core.Application.ShowAlertDialog("Error: " & ex.Message)

            End Try
        End Using
    End Sub
End Module
