' Event handlers of a form that restyles text and dimensions in the active drawing. One handler
' sets a chosen font on a named text style and sets the height, width factor and color of that
' style's DBText objects in the current space. Another handler writes text style, text color, text
' height, arrow size and extension to a named dimension style. Picking a style in a combo box
' fills the controls from the drawing first, so edits start from current values. The color buttons
' keep the chosen color in BackColor, where the apply handlers read it, and closing the form saves
' its settings.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.GraphicsInterface

Partial Public Class frm_lay_text_dim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Styles are matched by exact name and only the first match is changed. The style and the
    ''' texts are edited in one transaction, so a failure before Commit leaves both unchanged.
    ''' </summary>
    Private Sub btnChuyenFont_Click(sender As Object, e As EventArgs) Handles btnChuyenFont.Click
        Dim dwg As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = dwg.Database
        ' The lock lets this form event write to the drawing database.
        Using dwg.LockDocument
            Try
                Using tr As Transaction = db.TransactionManager.StartTransaction
                    Dim txStyleTbl As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                    For Each objid As ObjectId In txStyleTbl
                        Dim txStyleTblRcd As TextStyleTableRecord = tr.GetObject(objid, OpenMode.ForRead)
                        If txStyleTblRcd.Name = cbxTextStyle0Font.Text Then
                            txStyleTblRcd.UpgradeOpen()
                            ' For example, "romans.shx" sets FileName to the AutoCAD install path
                            ' plus "\Fonts\romans.shx". "Arial" becomes a typeface with bold and
                            ' italic off and charset and pitch 0.
                            If cbxFont.Text.ToUpper.Contains(".SHX") Then
                                Dim path As String = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.Path
                                Dim pathfont = path & "\Fonts\"
                                txStyleTblRcd.FileName = pathfont & cbxFont.Text
                            Else
                                txStyleTblRcd.Font = New Autodesk.AutoCAD.GraphicsInterface.FontDescriptor(cbxFont.Text, False, False, 0, 0)
                            End If
                            Exit For
                        End If
                    Next

                    ' Only entities in the space that is current now are touched, so texts inside
                    ' blocks or on other layouts keep their old look.
                    Dim mdlTbl As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead)

                    For Each id As ObjectId In mdlTbl
                        ' Comparing the class before opening skips every other entity type, MText
                        ' included.
                        If id.ObjectClass = Autodesk.AutoCAD.Runtime.RXObject.GetClass(GetType(DBText)) Then
                            Dim txt As DBText = tr.GetObject(id, OpenMode.ForRead)
                            If txt.TextStyleName = cbxTextStyle0Font.Text Then
                                txt.UpgradeOpen()
                                ' The text box strings are converted to Double implicitly.
                                ' Non-numeric input throws InvalidCastException, which is caught
                                ' below before Commit, so the font change is discarded as well.
                                txt.Height = txtTextHeight.Text
                                txt.WidthFactor = txtTextWidth.Text
                                txt.Color = Color.FromColor(btnTextColor.BackColor)
                            End If
                        End If


                    Next
                    tr.Commit()
                End Using
                ' A regen after commit redraws existing objects with the new style.
                dwg.Editor.Regen()
                MsgBox("Chuyển thành công", MsgBoxStyle.Information, "Thông báo")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MsgBox("Lỗi!" & vbLf & ex.Message)
            Catch ex As System.InvalidCastException
                MsgBox("Lỗi!" & vbLf & ex.Message)
            End Try
        End Using
    End Sub

   
    Private Sub btnTextColor_Click(sender As Object, e As EventArgs) Handles btnTextColor.Click
        Dim clrDialog As New ColorDialog
        clrDialog.IncludeByBlockByLayer = False
        ' The button's RGB is turned into a color index by GetACIfromRGB to preselect the dialog.
        ' The chosen color is stored back as RGB, and the apply handlers turn it into a true color
        ' with Color.FromColor.
        clrDialog.Color = Color.FromColorIndex(ColorMethod.ByAci, GetACIfromRGB(btnTextColor.BackColor))
        Dim result As DialogResult = clrDialog.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            btnTextColor.BackColor = clrDialog.Color.ColorValue
        End If
    End Sub
    Private Sub btnTextDimColor_Click(sender As Object, e As EventArgs) Handles btnTextDimColor.Click
        Dim clrDialog As New ColorDialog
        clrDialog.IncludeByBlockByLayer = False
        clrDialog.Color = Color.FromColorIndex(ColorMethod.ByAci, GetACIfromRGB(btnTextDimColor.BackColor))
        Dim result As DialogResult = clrDialog.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            btnTextDimColor.BackColor = clrDialog.Color.ColorValue
        End If
    End Sub
    ''' <summary>
    ''' Only the first dimension style with the name in cbxDimStyle_Mod is changed. Its text style
    ''' is looked up by the name typed in cbxTextStyleOfDim.
    ''' </summary>
    Private Sub btnDoiDim_Click(sender As Object, e As EventArgs) Handles btnDoiDim.Click
        Dim dwg As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = dwg.Database
        Using dwg.LockDocument
            Try
                Using tr As Transaction = db.TransactionManager.StartTransaction
                    Dim txStyleTbl As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)


                    Dim dimstyletable As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)

                    For Each objid As ObjectId In dimstyletable
                        Dim dimstyletablerecord As DimStyleTableRecord = tr.GetObject(objid, OpenMode.ForRead)
                        If dimstyletablerecord.Name = cbxDimStyle_Mod.Text Then
                            dimstyletablerecord.UpgradeOpen()
                            dimstyletablerecord.Dimtxsty = txStyleTbl(cbxTextStyleOfDim.Text)
                            dimstyletablerecord.Dimclrt = Color.FromColor(btnTextDimColor.BackColor)
                            ' The three sizes come from text boxes through implicit conversion to
                            ' Double. A bad entry throws InvalidCastException, and nothing is
                            ' committed.
                            dimstyletablerecord.Dimtxt = txtTextDimHeight.Text
                            dimstyletablerecord.Dimasz = txtArrowSize.Text
                            dimstyletablerecord.Dimexe = txtExtendDim.Text
                            Exit For
                        End If
                    Next

                    tr.Commit()
                End Using
                dwg.Editor.Regen()
                MsgBox("Chuyển thành công", MsgBoxStyle.Information, "Thông báo")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MsgBox("Lỗi!" & vbLf & ex.Message)
            Catch ex As System.InvalidCastException
                MsgBox("Lỗi!" & vbLf & ex.Message)
            End Try
        End Using
    End Sub
    Private Sub cbxDimStyle_Mod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxDimStyle_Mod.SelectedIndexChanged
        SetDimStyleProp()
    End Sub

    ''' <summary>
    ''' Works as the reverse of btnDoiDim and only reads the drawing, so it takes no lock.
    ''' Committing simply ends the read-only transaction.
    ''' </summary>
    Public Sub SetDimStyleProp()
        Dim dwg As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = dwg.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim txStyleTbl As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)


            Dim dimstyletable As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)

            For Each objid As ObjectId In dimstyletable
                ' TryCast skips any record that is not a dimension style instead of throwing.
                Dim dimstyletablerecord As DimStyleTableRecord = TryCast(tr.GetObject(objid, OpenMode.ForRead), DimStyleTableRecord)
                If dimstyletablerecord Is Nothing Then
                    Continue For
                End If
                If dimstyletablerecord.Name = cbxDimStyle_Mod.Text Then
                    Dim txstyle As TextStyleTableRecord = tr.GetObject(dimstyletablerecord.Dimtxsty, OpenMode.ForRead)
                    cbxTextStyleOfDim.Text = txstyle.Name
                    btnTextDimColor.BackColor = dimstyletablerecord.Dimclrt.ColorValue
                    ' The Double values are converted to strings implicitly for the text boxes.
                    txtTextDimHeight.Text = dimstyletablerecord.Dimtxt
                    txtArrowSize.Text = dimstyletablerecord.Dimasz
                    txtExtendDim.Text = dimstyletablerecord.Dimexe
                    Exit For
                End If
            Next

            tr.Commit()
        End Using
    End Sub
    Private Sub cbxTextStyle0Font_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxTextStyle0Font.SelectedIndexChanged
        GetFontName()
    End Sub

    ''' <summary>
    ''' An empty TrueType typeface means the style uses an SHX file, so its FileName is shown
    ''' instead. A bare "txt" gets ".shx" appended so that btnChuyenFont later treats it as an SHX
    ''' font.
    ''' </summary>
    Public Sub GetFontName()
        Dim dwg As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = dwg.Database
        Using dwg.LockDocument
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim txStyleTbl As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                For Each objid As ObjectId In txStyleTbl
                    Dim txStyleTblRcd As TextStyleTableRecord = TryCast(tr.GetObject(objid, OpenMode.ForRead), TextStyleTableRecord)
                    If txStyleTblRcd Is Nothing Then
                        Continue For
                    End If
                    If txStyleTblRcd.Name = cbxTextStyle0Font.Text Then
                        Dim str = txStyleTblRcd.Font.TypeFace
                        If str = "" Then
                            str = txStyleTblRcd.FileName
                            If str = "txt" Then
                                str = "txt.shx"
                            End If
                        End If
                        cbxFont.Text = str
                        Exit For
                    End If
                Next
                tr.Commit()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Runs on every close and stores the form's settings through SaveFormSertting under the key
    ''' "LAY_TEXT_DIM".
    ''' </summary>
    Private Sub frm_lay_text_dim_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Dim key As String = "LAY_TEXT_DIM"
        SaveFormSertting(Me, key)

    End Sub

End Class
#If False Then ' 016 Layer.vb holds this class, which the build takes
<Serializable()>
Class Layer
    Public Name As String
    Public Color As System.Drawing.Color
    Public Sub New(_name As String, _color As System.Drawing.Color)
        Name = _name
        Color = _color
    End Sub
End Class
#End If
