' Each AutoCAD command in this class builds an AutoLISP program as one long string. It writes that
' string over the same temporary file in the add-in's Data folder, then queues a LISP load of the
' file followed by one command that the program defines. Return_App_Path gives every command the
' same folder, so all commands share one file and each run replaces what the last one wrote. The
' .NET side does no drawing work. Picking, geometry and entity edits all happen in the LISP, which
' runs once the queued string executes after the invoking .NET command has returned. LISP globals
' set by one load, such as remembered defaults, stay in the drawing's LISP session for later runs.
Imports Autodesk.AutoCAD.Runtime

Public Class Command_Lisp

    'Lấy đường dẫn thư mục thực thi của ứng dụng
    Function Return_App_Path() As String
        Dim path As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        'Cắt tên file, để lấy thư mục
        path = System.IO.Path.GetDirectoryName(path)
        ' GetDirectoryName normally drops the trailing separator, but a drive root such as "C:\"
        ' keeps it, so the check avoids a doubled backslash. For example, "D:\Tools\Addin.dll"
        ' becomes "D:\Tools" and then "D:\Tools\".
        If Right(path, 1) <> "\" Then path = path & "\"
        Return path
    End Function

    ''' <summary>
    ''' DD_SXCAD writes the LISP command DD1 and runs it. The steps here (build the string,
    ''' overwrite the shared file, close it, queue load plus command) are repeated by every other
    ''' command method in the class.
    ''' </summary>
    <CommandMethod("DD_SXCAD")> Public Sub DD_LSP()
        ' All commands write to this one file name. Running another command before this one's
        ' queued load has executed would overwrite the program that is about to be loaded.
        Dim path As String = Return_App_Path() & "Data\Temp_lsp.sxc"
        ' Backslashes become forward slashes because the path is later embedded in a LISP string,
        ' where a backslash starts an escape sequence. The LISP load function accepts forward
        ' slashes, so "D:\Tools\Data\Temp_lsp.sxc" is sent as "D:/Tools/Data/Temp_lsp.sxc".
        path = path.Replace("\", "/")
        ' lưu lệnh lisp đổi vị trí đường dim lưu xuống file trước
        Dim ss As String = "(princ ""\nBy : http://cadtools.example/"")" & vbCrLf
        ' C:DD1 moves the dimension line of each selected rotated or aligned linear dimension so
        ' it passes through one picked point. The text point moves by the same offset. The names
        ' after the slash are locals, so they are cleared when the command ends.
        ss = ss & "(DEFUN C:DD1 (/ CMD SS LTH DEM PT DS KDL N70 GOCX GOCY PT13 PT14 PTI" & vbCrLf
        ss = ss & "                PT10 PT10I PT10N O10 N10 PT11 PT11N O11 N11 KC OSM OLDERR)" & vbCrLf
        ss = ss & "" & vbCrLf
        ' These helpers work on OSMODE bit 16384, which suspends running object snaps while
        ' keeping the chosen snap modes. logior sets the bit, logand with -16385 clears only that
        ' bit, and boole 6 (exclusive or) flips it.
        ss = ss & "(defun sleep_osnap ()(setvar ""OSMODE"" (logior (getvar ""OSMODE"") 16384)))" & vbCrLf
        ss = ss & "(defun wake_osnap ()(setvar ""OSMODE"" (logand (getvar ""OSMODE"") -16385)))" & vbCrLf
        ss = ss & "(defun toggle_osnap ()(setvar ""OSMODE"" (boole 6 (getvar ""OSMODE"") 16384)))" & vbCrLf
        ' CMDECHO, OSMODE and the current *error* handler are saved first, so the end of the
        ' command can put each one back.
        ss = ss & "(SETQ CMD (GETVAR ""CMDECHO""))" & vbCrLf
        ss = ss & "(SETQ OSM (GETVAR ""OSMODE""))" & vbCrLf
        ss = ss & "(SETQ OLDERR *error*" & vbCrLf
        ss = ss & "      *error* myerror)" & vbCrLf
        ss = ss & "(PRINC ""Choose dimesions:"")" & vbCrLf
        ' The selection has no filter, so any entity type can be picked. The loop below skips
        ' everything that is not a DIMENSION.
        ss = ss & "(SETQ SS (SSGET))" & vbCrLf
        ss = ss & "(SETVAR ""CMDECHO"" 0)" & vbCrLf
        ss = ss & "(SETQ PT (GETPOINT ""Select point: ""))" & vbCrLf
        ' The picked point is converted from the current UCS to world coordinates, and the UCS is
        ' then set to World. The angle, polar and inters calculations below then work in the same
        ' frame as the definition points stored in the entity data.
        ss = ss & "(SETQ PT (TRANS PT 1 0))" & vbCrLf
        ss = ss & "(COMMAND ""UCS"" ""W"")" & vbCrLf
        ss = ss & "(SETQ LTH (SSLENGTH SS))" & vbCrLf
        ss = ss & "(SETQ DEM 0)" & vbCrLf
        ' Running snaps are suspended for the whole loop so no computed point is pulled to a
        ' nearby object.
        ss = ss & "(sleep_osnap)" & vbCrLf
        ' DEM walks the selection from index 0 to LTH-1. DEM is incremented after the IF, so
        ' entities that are not dimensions are skipped without breaking the count.
        ss = ss & "(WHILE (< DEM LTH)" & vbCrLf
        ss = ss & "    (PROGN" & vbCrLf
        ss = ss & "(SETQ DS (ENTGET (SSNAME SS DEM)))" & vbCrLf
        ss = ss & "(SETQ KDL (CDR (ASSOC 0 DS)))" & vbCrLf
        ss = ss & "(IF (= ""DIMENSION"" KDL)" & vbCrLf
        ss = ss & "   (PROGN" & vbCrLf
        ' Group 10 is the definition point on the dimension line, 11 is the text midpoint, and 13
        ' and 14 are the extension-line origins picked when the dimension was made.
        ss = ss & "(SETQ PT13 (CDR (ASSOC 13 DS)))" & vbCrLf
        ss = ss & "(SETQ PT14 (CDR (ASSOC 14 DS)))" & vbCrLf
        ss = ss & "(SETQ PT10 (CDR (ASSOC 10 DS)))" & vbCrLf
        ss = ss & "(SETQ PT11 (CDR (ASSOC 11 DS)))" & vbCrLf
        ss = ss & "(SETQ N70 (CDR (ASSOC 70 DS)))" & vbCrLf
        ' Group 70 holds the dimension type. 0 is rotated and 1 is aligned, bit 32 is set on
        ' dimensions with their own block, and bit 128 marks text moved by the user. So 32, 33,
        ' 160 and 161 cover rotated and aligned dimensions with or without moved text. Angular,
        ' radial, ordinate and other types are left alone.
        ss = ss & "(IF (OR (= N70 32) (= N70 33) (= N70 160) (= N70 161))" & vbCrLf
        ss = ss & "   (PROGN" & vbCrLf
        ' GOCY is the direction from the dimension-line point 10 to the extension origin 14, which
        ' runs along the extension line. GOCX adds a quarter turn, giving the direction of the
        ' dimension line itself.
        ss = ss & "(SETQ GOCY (ANGLE PT10 PT14))" & vbCrLf
        ss = ss & "(SETQ GOCX (+ GOCY (/ PI 2)))" & vbCrLf
        ss = ss & "(SETVAR ""OSMODE"" 0)" & vbCrLf
        ' PTI and PT10I are helper points two units away, used only to define direction for
        ' INTERS. With NIL as the last argument, INTERS treats both pairs as infinite lines, so
        ' the result is where the line through PT parallel to the dimension line crosses the
        ' extension line through PT10. Example: PT10 (0,5), PT14 (0,0), PT (3,8). GOCY points
        ' down, GOCX is horizontal, and PT10N is (0,8).
        ss = ss & "(SETQ PTI (POLAR PT GOCX 2))" & vbCrLf
        ss = ss & "(SETQ PT10I (POLAR PT10 GOCY 2))" & vbCrLf
        ss = ss & "(SETQ PT10N (INTERS PT PTI PT10 PT10I NIL))" & vbCrLf
        ' KC is how far the dimension line moves. In the example above it is 3.
        ss = ss & "(SETQ KC (DISTANCE PT10 PT10N))" & vbCrLf
        ss = ss & "(SETQ O10 (ASSOC 10 DS))" & vbCrLf
        ' SUBST swaps the old group 10 pair for the new one in the entity list. It matches the
        ' pair read from the same list, so only that entry changes.
        ss = ss & "(SETQ N10 (CONS 10 PT10N))" & vbCrLf
        ss = ss & "(SETQ DS (SUBST N10 O10 DS))" & vbCrLf
        ' The text point moves by the same vector as the dimension line: same direction
        ' PT10→PT10N, same length KC. In the example, a text point at (2,5) goes to (2,8), so the
        ' text keeps its place relative to the line.
        ss = ss & "(SETQ PT11N (POLAR PT11 (ANGLE PT10 PT10N) KC))" & vbCrLf
        ss = ss & "(SETQ O11 (ASSOC 11 DS))" & vbCrLf
        ss = ss & "(SETQ N11 (CONS 11 PT11N))" & vbCrLf
        ss = ss & "(SETQ DS (SUBST N11 O11 DS))" & vbCrLf
        ' ENTMOD writes the edited list back to the drawing. Both substitutions must be done on DS
        ' before this call, because each ENTMOD uses the full list as it stands.
        ss = ss & "(ENTMOD DS)" & vbCrLf
        ss = ss & "   )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "   )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(SETQ DEM (+ DEM 1))" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ' UCS P restores the UCS that was current before the switch to World. The snap bit is then
        ' cleared and OSMODE is set back to its saved value, which also undoes the OSMODE 0 set
        ' inside the loop.
        ss = ss & "(COMMAND ""UCS"" ""P"")" & vbCrLf
        ss = ss & "(wake_osnap)" & vbCrLf
        ss = ss & "(SETVAR ""OSMODE"" OSM)" & vbCrLf
        ss = ss & "(SETVAR ""CMDECHO"" CMD)" & vbCrLf
        ss = ss & "(setq *error* OLDERR)" & vbCrLf
        ss = ss & "(PRINC)" & vbCrLf
        ' This closing parenthesis ends the C:DD1 definition. The grtext form added next is
        ' outside the defun, so it runs at load time.
        ss = ss & ")" & vbCrLf
        Dim ghi As String = "sxCAD - Pham Quoc Norlazo - cadtools.example"
        ' grtext -1 writes ghi to the status-line area of the drawing window as soon as the file
        ' is loaded.
        ss = ss & "(grtext -1 """ & ghi & """)"
        ' Passing False as the append flag makes StreamWriter truncate the file. Close flushes
        ' everything before the load is queued, so the LISP side always reads a complete program.
        Dim sWriter As New System.IO.StreamWriter(path, False)
        sWriter.Write(ss)
        sWriter.Close()
        'Gởi lệnh mới tạo xuống
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' SendStringToExecute queues the string for the active document instead of running it at
        ' once. The arguments activate the document, do not wrap up an inactive one, and do not
        ' echo the text. The trailing space acts as Enter after the command name. The leading
        ' underscore asks AutoCAD for the global command name.
        acDoc.SendStringToExecute("(Load """ & path & """) _DD1 ", True, False, False)

        Try

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' CD_SXCAD writes C:CD1, which trims or extends the extension lines of each selected rotated
    ''' or aligned linear dimension. Their origins, groups 13 and 14, are moved onto one line
    ''' through a picked point, parallel to the dimension line.
    ''' </summary>
    <CommandMethod("CD_SXCAD")> Public Sub CD_LSP()
        Dim path As String = Return_App_Path() & "Data\Temp_lsp.sxc"
        path = path.Replace("\", "/")
        ' lưu lệnh lisp cắt dim lưu xuống file trước
        Dim ss As String = "(princ ""\nBy : http://cadtools.example/"")" & vbCrLf
        ss = ss & "(DEFUN C:CD1 (/ CMD SS LTH DEM PT DS KDL N70 GOCX GOCY PT13 PT14 PTI PT13I PT14I" & vbCrLf
        ss = ss & "                PT13N PT14N O13 O14 N13 N14 OSM OLDERR PT10 PT11)" & vbCrLf
        ss = ss & "(SETQ CMD (GETVAR ""CMDECHO""))" & vbCrLf
        ss = ss & "(SETQ OSM (GETVAR ""OSMODE""))" & vbCrLf
        ss = ss & "(SETQ OLDERR *error*" & vbCrLf
        ss = ss & "      *error* myerror)" & vbCrLf
        ' The prompts are written as \U+ escape sequences, which AutoCAD turns into Unicode
        ' characters when it displays them. The file text itself therefore stays in plain ASCII.
        ss = ss & "(PRINC ""\nCH\U+1ECCN DIM C\U+1EA6N C\U+1EAET :"")" & vbCrLf
        ss = ss & "(SETQ SS (SSGET))" & vbCrLf
        ss = ss & "(SETVAR ""CMDECHO"" 0)" & vbCrLf
        ss = ss & "(SETQ PT (GETPOINT ""\nCH\U+1ECCN \U+0110I\U+1EC2M C\U+1EAET DIM :""))" & vbCrLf
        ss = ss & "(SETQ PT (TRANS PT 1 0))" & vbCrLf
        ss = ss & "(COMMAND ""UCS"" ""W"")" & vbCrLf
        ss = ss & "(SETQ LTH (SSLENGTH SS))" & vbCrLf
        ss = ss & "(SETQ DEM 0)" & vbCrLf
        ss = ss & "(WHILE (< DEM LTH)" & vbCrLf
        ss = ss & "    (PROGN" & vbCrLf
        ' The vbTab characters only indent the generated LISP. They change nothing when the code
        ' is read.
        ss = ss & vbTab & "(SETQ DS (ENTGET (SSNAME SS DEM)))" & vbCrLf
        ss = ss & vbTab & "(SETQ KDL (CDR (ASSOC 0 DS)))" & vbCrLf
        ss = ss & vbTab & "(IF (= ""DIMENSION"" KDL)" & vbCrLf
        ss = ss & vbTab & "   (PROGN" & vbCrLf
        ss = ss & vbTab & vbTab & "(SETQ PT10 (CDR (ASSOC 10 DS)))" & vbCrLf
        ss = ss & vbTab & vbTab & "(SETQ PT11 (CDR (ASSOC 11 DS)))" & vbCrLf
        ss = ss & vbTab & vbTab & "(SETQ PT13 (CDR (ASSOC 13 DS)))" & vbCrLf
        ss = ss & vbTab & vbTab & "(SETQ PT14 (CDR (ASSOC 14 DS)))" & vbCrLf
        ss = ss & vbTab & vbTab & "(SETQ N70 (CDR (ASSOC 70 DS)))" & vbCrLf
        ss = ss & vbTab & vbTab & "(IF (OR (= N70 32) (= N70 33) (= N70 160) (= N70 161))" & vbCrLf
        ss = ss & vbTab & vbTab & "   (PROGN" & vbCrLf
        ' As in DD1, GOCY runs along the extension line, from point 10 towards point 14, and GOCX
        ' is the dimension-line direction at a right angle to it.
        ss = ss & vbTab & vbTab & vbTab & "(SETQ GOCY (ANGLE PT10 PT14))" & vbCrLf
        ss = ss & vbTab & vbTab & vbTab & "(SETQ GOCX (+ GOCY (/ PI 2)))" & vbCrLf
        ' OSMODE is forced to 0 on every dimension that matches. The saved OSM value is put back
        ' only after the loop.
        ss = ss & vbTab & vbTab & "(SETVAR ""OSMODE"" 0)" & vbCrLf
        ss = ss & vbTab & vbTab & "(SETQ PTI (POLAR PT GOCX 2))" & vbCrLf
        ' Each extension line gets its own helper point two units along GOCY. The two INTERS calls
        ' then drop both origins onto the line through PT parallel to the dimension line. Example:
        ' a horizontal dimension with origins (0,0) and (10,0), dimension line at y=5, and PT
        ' (4,-2). PT13N becomes (0,-2) and PT14N becomes (10,-2).
        ss = ss & vbTab & vbTab & "(SETQ PT13I (POLAR PT13 GOCY 2))" & vbCrLf
        ss = ss & vbTab & vbTab & "(SETQ PT14I (POLAR PT14 GOCY 2))" & vbCrLf
        ss = ss & vbTab & vbTab & "(SETQ PT13N (INTERS PT PTI PT13 PT13I NIL))" & vbCrLf
        ss = ss & vbTab & vbTab & "(SETQ PT14N (INTERS PT PTI PT14 PT14I NIL))" & vbCrLf
        ss = ss & vbTab & vbTab & "(SETQ O13 (ASSOC 13 DS))" & vbCrLf
        ss = ss & vbTab & vbTab & "(SETQ O14 (ASSOC 14 DS))" & vbCrLf
        ss = ss & vbTab & vbTab & "(SETQ N13 (CONS 13 PT13N))" & vbCrLf
        ss = ss & vbTab & vbTab & "(SETQ N14 (CONS 14 PT14N))" & vbCrLf
        ' Both SUBST calls edit DS before the single ENTMOD, so the dimension is updated once with
        ' both new origins. Groups 10 and 11 are left as they were.
        ss = ss & vbTab & vbTab & "(SETQ DS (SUBST N13 O13 DS))" & vbCrLf
        ss = ss & vbTab & vbTab & "(SETQ DS (SUBST N14 O14 DS))" & vbCrLf
        ss = ss & vbTab & vbTab & "(ENTMOD DS)" & vbCrLf
        ss = ss & vbTab & vbTab & "   )" & vbCrLf
        ss = ss & vbTab & vbTab & ")" & vbCrLf
        ss = ss & vbTab & "   )" & vbCrLf
        ss = ss & vbTab & ")" & vbCrLf
        ss = ss & vbTab & "(SETQ DEM (+ DEM 1))" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ' UCS, CMDECHO, OSMODE and the error handler are restored in the same way as in DD1.
        ss = ss & "(COMMAND ""UCS"" ""P"")" & vbCrLf
        ss = ss & "(SETVAR ""CMDECHO"" CMD)" & vbCrLf
        ss = ss & "(SETVAR ""OSMODE"" OSM)" & vbCrLf
        ss = ss & "(setq *error* OLDERR)" & vbCrLf
        ss = ss & "(PRINC)" & vbCrLf
        ss = ss & ")" & vbCrLf
        Dim ghi As String = "sxCAD - Pham Quoc Norlazo - cadtools.example"
        ss = ss & "(grtext -1 """ & ghi & """)"
        Dim sWriter As New System.IO.StreamWriter(path, False)
        sWriter.Write(ss)
        sWriter.Close()
        'Gởi lệnh mới tạo xuống
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("(Load """ & path & """) _CD1 ", True, False, False)

        Try

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' FT_SXCAD loads two commands, FT1 and DF1, and starts only FT1. DF1 becomes available by
    ''' typing its name after this load.
    ''' </summary>
    <CommandMethod("FT_SXCAD")> Public Sub CAN_LE_TEXT()
        Dim path As String = Return_App_Path() & "Data\Temp_lsp.sxc"
        path = path.Replace("\", "/")
        ' lưu lệnh lisp căn lề text và dàn đều khoảng cách dòng
        Dim ss As String = "(princ ""\nBy : http://cadtools.example/"")" & vbCrLf
        ' C:FT1 recreates each selected text at the reference text's X position, aligned left,
        ' center, right or fit, then erases the originals. It declares no locals, so canle stays
        ' set after the command ends and is offered as the default next time.
        ss = ss & "(defun c:FT1()" & vbCrLf
        ' The "*TEXT" filter accepts any entity type whose name ends in TEXT, such as TEXT and
        ' MTEXT.
        ss = ss & "(setq txt (ssget '((0 . ""*TEXT""))))" & vbCrLf
        ss = ss & "(setq mau (entget (car (entsel ""\nCh\U+1ECDn text chu\U+1EA9n ""))))" & vbCrLf
        ss = ss & "(command ""undo"" ""begin"")" & vbCrLf
        ss = ss & "(setq oldos (getvar ""osmode""))" & vbCrLf
        ss = ss & "(setq olcol (getvar ""CEColor""))" & vbCrLf
        ss = ss & "(setq ollay (getvar ""Clayer""))" & vbCrLf
        ss = ss & "(setq olstyle (getvar ""textstyle""))" & vbCrLf
        ' textbox returns the lower-left and upper-right corners of the reference text's box. di
        ' is the distance between those two corners, so it is the box diagonal, close to the width
        ' for a long single line. Example: corners (0,0) and (40,3) give di ≈ 40.11.
        ss = ss & "(setq TB  (textbox mau) LC  (car TB) RC (cadr TB) di (distance LC RC) i 0)" & vbCrLf
        ss = ss & "(setq h (cdr(assoc 40 mau)))" & vbCrLf
        ss = ss & "(setq x1 (cdr(assoc 10 mau)))" & vbCrLf
        ' x1 is the reference insertion point. x2 is half of di to the right and x3 the full di to
        ' the right, each pulled back by a small share of the text height. Example: x1 (100,50),
        ' di 40, h 2.5 gives x2 at X 119.925 and x3 at X 139.85.
        ss = ss & "(setq x2 (list (+ (car x1) (* di 0.5) (* -0.03 h)) (cadr x1)))" & vbCrLf
        ss = ss & "(setq x3 (list (+ (car x1) di (* -0.06 h)) (cadr x1)))" & vbCrLf
        ' The previous choice is kept as the default, and "Left" is used on the first run.
        ' getkword returns nil when Enter is pressed, and the cond then falls back to the stored
        ' value.
        ss = ss & "(setq canle (cond (canle) (""Left"")))" & vbCrLf
        ss = ss & "(initget ""Left Center Right Fit"")" & vbCrLf
        ss = ss & "(setq canle (cond ((getkword (strcat ""\Ch\U+1ECDn v\U+1ECB tr\U+00ED c\U+0103n l\U+1EC1 [Left/Center/Right/Fit/]<"" canle "">""))) (canle)))" & vbCrLf
        ss = ss & "(setq oldang (getvar ""Angbase""))" & vbCrLf
        ' ANGBASE is set to 0 and the UCS to World, so the rotation of 0 passed to TEXT below
        ' always means the world X direction.
        ss = ss & "(command ""angbase"" 0 ""ucs"" ""w"")" & vbCrLf
        ss = ss & "(repeat (sslength txt)" & vbCrLf
        ss = ss & "(setq txt_ent (entget (ssname txt i)))" & vbCrLf
        ss = ss & "(setq txt_val (cdr(assoc 1 txt_ent)))" & vbCrLf
        ss = ss & "(setq txt_st (cdr(assoc 7 txt_ent)))" & vbCrLf
        ss = ss & "(setq txt_lay (cdr(assoc 8 txt_ent)))" & vbCrLf
        ss = ss & "(setq txt_h (cdr(assoc 40 txt_ent)))" & vbCrLf
        ss = ss & "(setq txt_fctr (cdr(assoc 41 txt_ent)))" & vbCrLf
        ss = ss & "(setq txt_clr (cdr(assoc 62 txt_ent)))" & vbCrLf
        ' Only the Y of each source text is kept. X always comes from the reference through pt1,
        ' pt2 or pt3, which is what lines the texts up.
        ss = ss & "(setq y1 (cdr(assoc 10 txt_ent)))" & vbCrLf
        ' When the entity carries group 43, which plain TEXT does not, the width factor is forced
        ' to 1 and the point is lowered by one text height. The new single-line text then sits
        ' near where the old top-anchored text began.
        ss = ss & "(if (cdr(assoc 43 txt_ent)) (setq txt_fctr 1 y1 (list (car y1) (- (cadr y1) txt_h))))" & vbCrLf
        ss = ss & "(setq pt1 (list (car x1) (cadr y1)))" & vbCrLf
        ss = ss & "(setq pt2 (list (car x2) (cadr y1)))" & vbCrLf
        ss = ss & "(setq pt3 (list (car x3) (cadr y1)))" & vbCrLf
        ' The -style call reuses the source text's style with height 0 and its width factor. The
        ' same command list then sets CLAYER, COLOR and OSMODE, so each new text lands on the
        ' source layer and colour without snapping.
        ss = ss & "(command ""-style"" txt_st """" 0 txt_fctr """" """" """" """" ""clayer"" txt_lay ""color"" txt_clr ""osmode"" 0)" & vbCrLf
        ss = ss & "(if (eq canle ""Left"") (command ""text"" pt1 txt_h 0 txt_val))" & vbCrLf
        ss = ss & "(if (eq canle ""Center"") (command ""text"" ""C"" pt2 txt_h 0 txt_val))" & vbCrLf
        ss = ss & "(if (eq canle ""Right"") (command ""text"" ""R"" pt3 txt_h 0 txt_val))" & vbCrLf
        ' Fit mode passes pt1 and pt3 as the two baseline ends, so every fitted text is stretched
        ' to the same span between the reference X and x3.
        ss = ss & "(if (eq canle ""Fit"") (command ""text"" ""F"" pt1 pt3 txt_h txt_val))" & vbCrLf
        ss = ss & "(setq i (+ i 1))" & vbCrLf
        ' Colour is reset to ByLayer after each text so the source colour does not carry into
        ' later drawing. The saved CECOLOR is restored after the loop anyway.
        ss = ss & "(command ""color"" ""bylayer"")" & vbCrLf
        ss = ss & ");repeat" & vbCrLf
        ss = ss & "(command ""ucs"" ""p"")" & vbCrLf
        ss = ss & "(setvar ""textstyle"" olstyle)" & vbCrLf
        ss = ss & "(setvar ""angbase"" oldang)" & vbCrLf
        ss = ss & "(setvar ""Clayer"" ollay)" & vbCrLf
        ss = ss & "(setvar ""CECOLOR"" olcol)" & vbCrLf
        ss = ss & "(setvar ""osmode"" oldos)" & vbCrLf
        ' The originals are erased only after every replacement has been created. Everything
        ' between undo begin and undo end can be undone as one step.
        ss = ss & "(command ""erase"" txt """")" & vbCrLf
        ss = ss & "(command ""undo"" ""end"")" & vbCrLf
        ss = ss & ");defun" & vbCrLf
        ' ss2ent turns a selection set into a list of entity names in selection order. A nil set
        ' gives a count of 0 and an empty list. Names are consed on in reverse and then reversed
        ' once at the end.
        ss = ss & "(defun ss2ent (ss / sodt index lstent)" & vbCrLf
        ss = ss & "(setq " & vbTab & "sodt (if ss (sslength ss) 0)" & vbCrLf
        ss = ss & vbTab & "index 0)" & vbCrLf
        ss = ss & "(repeat sodt" & vbCrLf
        ss = ss & "(setq " & vbTab & "ent (ssname ss index)" & vbCrLf
        ss = ss & vbTab & "index (1+ index)" & vbCrLf
        ss = ss & vbTab & "lstent (cons ent lstent)" & vbCrLf
        ss = ss & ");setq" & vbCrLf
        ss = ss & ");repeat" & vbCrLf
        ss = ss & "(reverse lstent)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ' C:DF1 respaces selected texts evenly from top to bottom. It then shifts the whole group
        ' so the picked reference text goes back to its original place.
        ss = ss & "(defun c:DF1()" & vbCrLf
        ss = ss & "(setq oldos (getvar ""osmode""))" & vbCrLf
        ss = ss & "(setq " & vbTab & "ss (ssget '((0 . ""*TEXT"")))" & vbCrLf
        ss = ss & vbTab & "lst (ss2ent ss)" & vbCrLf
        ' The list is sorted by X (cadr of group 10) and then by Y (caddr) in descending order.
        ' The second sort decides the final order, so the list runs from highest to lowest text.
        ss = ss & vbTab & "lst (vl-sort lst '(lambda (e1 e2) (< (cadr (assoc 10 (entget e1))) (cadr (assoc 10 (entget e2))))))" & vbCrLf
        ss = ss & vbTab & "lst (vl-sort lst '(lambda (e1 e2) (> (caddr (assoc 10 (entget e1))) (caddr (assoc 10 (entget e2))))))" & vbCrLf
        ss = ss & ");setq" & vbCrLf
        ss = ss & "(command ""undo"" ""begin"")" & vbCrLf
        ' A fixed running-snap mask is switched on only while the spacing is picked, so getdist
        ' can snap to existing geometry. OSMODE is set to 0 again before any text is moved.
        ss = ss & "(setvar ""osmode"" 15359)" & vbCrLf
        ss = ss & "(setq kc (getdist ""\nNh\U+1EADp kho\U+1EA3ng c\U+00E1ch gi\U+1EEFa c\U+00E1c d\U+00F2ng text ho\U+1EB7c pick ch\U+1ECDn ""))" & vbCrLf
        ' ddau is the insertion point of the top text after sorting. i counts rows, and a2
        ' collects every moved text for the final shift.
        ss = ss & "(setq ddau (cdr(assoc 10 (entget(car lst)))) i 0 a2 (ssadd))" & vbCrLf
        ss = ss & "(setq mau (entget (car (entsel ""\nCh\U+1ECDn text chu\U+1EA9n ""))))" & vbCrLf
        ss = ss & "(setq ptmau (cdr(assoc 10 mau)))" & vbCrLf
        ss = ss & "(setq ym (cadr ptmau))" & vbCrLf
        ss = ss & "(foreach e lst" & vbCrLf
        ss = ss & "(setq ent (entget e))" & vbCrLf
        ss = ss & "(setq dcuoi (cdr(assoc 10 ent)))" & vbCrLf
        ss = ss & "(setq yi (cadr dcuoi))" & vbCrLf
        ' Each text keeps its own X but gets the Y of the top text minus i times the spacing. With
        ' top Y 100 and spacing 8, three texts end at 100, 92 and 84.
        ss = ss & "(setq ddauu (list (car dcuoi) (- (cadr ddau) (* i kc))))" & vbCrLf
        ' ptgoc is set only for a text whose original Y equals the reference Y exactly. The
        ' reference text must therefore be among the selected texts for the final move to have a
        ' base point.
        ss = ss & "(if (= yi ym) (setq ptgoc (list (car dcuoi) (- (cadr ddau) (* i kc)))))" & vbCrLf
        ss = ss & "(setvar ""osmode"" 0)" & vbCrLf
        ss = ss & "(command ""move"" e """" dcuoi ddauu)" & vbCrLf
        ss = ss & "(setq " & vbTab & "a2 (ssadd e a2))" & vbCrLf
        ss = ss & "(setq i (1+ i))" & vbCrLf
        ss = ss & ");foreach" & vbCrLf
        ' The group moves by the vector from ptgoc to the reference's original point. Example: the
        ' reference was at Y 90 and landed at 92, so all texts move down 2 and end at 98, 90 and
        ' 82.
        ss = ss & "(command ""move"" a2 """" ptgoc ptmau)" & vbCrLf
        ss = ss & "(setvar ""osmode"" oldos)" & vbCrLf
        ss = ss & "(command ""undo"" ""end"")" & vbCrLf
        ss = ss & "(Princ)" & vbCrLf
        ss = ss & ")" & vbCrLf
        Dim ghi As String = "sxCAD - Pham Quoc Norlazo - cadtools.example"
        ss = ss & "(grtext -1 """ & ghi & """)"
        Dim sWriter As New System.IO.StreamWriter(path, False)
        sWriter.Write(ss)
        sWriter.Close()
        'Gởi lệnh mới tạo xuống
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("(Load """ & path & """) _FT1 ", True, False, False)
    End Sub
    ''' <summary>
    ''' AR_SXCAD writes C:AR1, which adds up areas picked inside closed regions, adjusts the total
    ''' for a drawing scale, and writes the result into a picked text.
    ''' </summary>
    <CommandMethod("AR_SXCAD")> Public Sub TINH_DIEN_TICH()
        Dim path As String = Return_App_Path() & "Data\Temp_lsp.sxc"
        path = path.Replace("\", "/")
        ' lưu lệnh lisp tính diện tích
        Dim ss As String = "(defun c:AR1() ;" & vbCrLf
        ss = ss & "(setvar ""cmdecho"" 0)" & vbCrLf
        ss = ss & "(setvar ""DIMZIN"" 0)" & vbCrLf
        ss = ss & "(if (= Ty_le nil)" & vbCrLf
        ss = ss & "(progn" & vbCrLf
        ss = ss & "(setq Ty_le (getreal ""\nNh\U+1EADp t\U+1EF7 l\U+1EC7<1000>:""))" & vbCrLf
        ss = ss & "(if (= Ty_le nil)(setq Ty_le 1000.00))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(progn" & vbCrLf
        ' On later runs the stored scale is shown, and an empty answer counts as K, which keeps
        ' it. Only C or c asks for a new value. Any other answer leaves the stored scale
        ' unchanged.
        ss = ss & "(setq khaibaoTy_le (getstring (strcat ""\nT\U+1EF7 l\U+1EC7 ="" (rtos Ty_le 2 0) ""C\U+00F3 mu\U+1ED1n thay \U+0111\U+1ED5i kh\U+00F4ng <K>,C:"")))" & vbCrLf
        ss = ss & "(if (= (strlen khaibaoTy_le) 0) (setq khaibaoTy_le ""K""))" & vbCrLf
        ss = ss & "(if (or (= khaibaoTy_le ""k"") (= khaibaoTy_le ""K""))" & vbCrLf
        ss = ss & "(progn" & vbCrLf
        ss = ss & "(princ (strcat ""\nti le = "" (rtos Ty_le 2 0)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (or (= khaibaoTy_le ""c"") (= khaibaoTy_le ""C""))" & vbCrLf
        ss = ss & "(progn" & vbCrLf
        ss = ss & "(setq Ty_le (getreal ""\nNh\U+1EADp t\U+1EF7 l\U+1EC7<1000>:""))" & vbCrLf
        ss = ss & "(if (= Ty_le nil)(setq Ty_le 1000.00))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ") " & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (= So_Le nil)" & vbCrLf
        ss = ss & "(progn" & vbCrLf
        ' The number of decimals follows the same first-run and keep/change pattern as the scale,
        ' with a default of 2.
        ss = ss & "(setq So_Le (getint ""\nS\U+1ED1 l\U+1EBD sau  d\U+1EA5u ph\U+1EA9y <2>:""))" & vbCrLf
        ss = ss & "(if (= So_Le nil)(setq So_Le 2))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(progn" & vbCrLf
        ss = ss & "(setq khaibaoSo_Le (getstring (strcat ""\nS\U+1ED1 l\U+1EBD sau  d\U+1EA5u ph\U+1EA9y ="" (rtos So_Le 2 0) "" C\U+00F3 mu\U+1ED1n thay \U+0111\U+1ED5i ? <K>,C:"")))" & vbCrLf
        ss = ss & "(if (= (strlen khaibaoSo_Le) 0) (setq khaibaoSo_Le ""K""))" & vbCrLf
        ss = ss & "(if (or (= khaibaoSo_Le ""k"") (= khaibaoSo_Le ""K""))" & vbCrLf
        ss = ss & "(progn" & vbCrLf
        ss = ss & "(princ (strcat ""\nS\U+1ED1 l\U+1EBD sau  d\U+1EA5u ph\U+1EA9y ="" (rtos So_Le 2 0)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (or (= khaibaoSo_Le ""c"") (= khaibaoSo_Le ""C""))" & vbCrLf
        ss = ss & "(progn" & vbCrLf
        ss = ss & "(setq So_Le (getint ""\nS\U+1ED1 l\U+1EBD sau  d\U+1EA5u ph\U+1EA9y <2>:""))" & vbCrLf
        ss = ss & "(if (= So_Le nil)(setq So_Le 2))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ") " & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ' The area is divided by the square of 1000/Ty_le. A scale of 1000 leaves areas as
        ' measured. A scale of 500 gives He_so 2 and He_so2 4, so 400 measured units become 100.
        ss = ss & "(setq He_so (/ 1000 Ty_le))" & vbCrLf
        ss = ss & "(setq He_so2 (* He_so He_so)) " & vbCrLf
        ss = ss & "(setq dtl 0)" & vbCrLf
        ss = ss & "(setq ss (ssadd))" & vbCrLf
        ss = ss & "(setq oslast (getvar ""OSMODE""))" & vbCrLf
        ' Running snaps are cleared so the boundary seed points are taken exactly where picked.
        ' The saved OSMODE value is restored after the loop.
        ss = ss & "(command ""osnap"" """")" & vbCrLf
        ss = ss & "(print)" & vbCrLf
        ss = ss & "(print)" & vbCrLf
        ss = ss & "(setq pt1 (getpoint ""\nCh\U+1ECDn v\U+00F9ng k\U+00EDn c\U+1EA7n t\U+00EDnh di\U+1EC7n t\U+00EDch : ""))" & vbCrLf
        ' The loop ends when getpoint returns nil, which happens when the user presses Enter
        ' instead of picking a point.
        ss = ss & "(while (/= pt1 nil)" & vbCrLf
        ' -boundary builds a closed outline around each picked point. AREA then measures that new
        ' entity through "last", and its value is read from the AREA system variable.
        ss = ss & "(command ""-boundary"" pt1 """")" & vbCrLf
        ss = ss & "(setq et (entlast))" & vbCrLf
        ss = ss & "(ssadd et ss)" & vbCrLf
        ss = ss & "(command ""area"" ""e"" ""last"")" & vbCrLf
        ss = ss & "(setq vsize ( /(getvar ""VIEWSIZE"") 50 ))" & vbCrLf
        ' The hatch, scaled to a fiftieth of the view height, only marks which regions are already
        ' counted. Its entity and the boundary both go into ss, so both are erased after the loop.
        ss = ss & "(command ""hatch"" ""ANSI31"" vsize ""0"" ""last"" """")" & vbCrLf
        ss = ss & "(setq et (entlast))" & vbCrLf
        ss = ss & "(ssadd et ss)" & vbCrLf
        ss = ss & "(setq dtcon (getvar ""AREA""))" & vbCrLf
        ss = ss & "(setq dtl (+ dtcon dtl))" & vbCrLf
        ss = ss & "(print)" & vbCrLf
        ss = ss & "(print)" & vbCrLf
        ss = ss & "(setq pt1 (getpoint ""\nCh\U+1ECDn v\U+00F9ng k\U+00EDn c\U+1EA7n t\U+00EDnh di\U+1EC7n t\U+00EDch : ""))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(command ""setvar"" ""OSMODE"" oslast)" & vbCrLf
        ss = ss & "(command ""erase"" ss """")" & vbCrLf
        ss = ss & "(setq ss nil)" & vbCrLf
        ss = ss & "(command ""redraw"")" & vbCrLf
        ss = ss & "(setq dtl (/ (/ dtl He_so2) 1)) " & vbCrLf
        ' entsel is repeated until something is actually picked. The picked entity's group 1
        ' string is then replaced, so it is expected to be a text-like entity.
        ss = ss & "(setq en (car (entsel ""Thay cho s\U+1ED1 : "")))" & vbCrLf
        ss = ss & "(while (= en nil)" & vbCrLf
        ss = ss & "(setq en (car (entsel ""Thay cho s\U+1ED1 : "")))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq elst (entget en))" & vbCrLf
        ss = ss & "(setq elstold (assoc 1 elst)) " & vbCrLf
        ' rtos in decimal mode with So_Le places formats the total. DIMZIN was set to 0 earlier so
        ' trailing zeros stay, for example 12.5 with 2 places gives "12.50".
        ss = ss & "(setq elstnew (cons 1 (rtos dtl 2 So_Le)))" & vbCrLf
        ss = ss & "(setq elst (subst elstnew elstold elst))" & vbCrLf
        ss = ss & "(entmod elst)" & vbCrLf
        ss = ss & "(setq elst nil)" & vbCrLf
        ss = ss & "(setq dtl nil)" & vbCrLf
        ' The updated text is changed to colour 1 (red) so written results stand out.
        ss = ss & "(command ""_change"" en """" ""p"" ""c"" ""1"" """")" & vbCrLf
        ss = ss & ")" & vbCrLf
        Dim ghi As String = "sxCAD - Pham Quoc Norlazo - cadtools.example"
        ss = ss & "(grtext -1 """ & ghi & """)"
        Dim sWriter As New System.IO.StreamWriter(path, False)
        sWriter.Write(ss)
        sWriter.Close()
        'Gởi lệnh mới tạo xuống
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("(Load """ & path & """) _AR1 ", True, False, False)
    End Sub
    ''' <summary>
    ''' TANG_SXCAD loads the numbering commands OD, TANG1 and oCA with their helpers, and starts
    ''' TANG1. The other two can be typed afterwards.
    ''' </summary>
    <CommandMethod("TANG_SXCAD")> Public Sub COPYTANGDAN()
        Dim path As String = Return_App_Path() & "Data\Temp_lsp.sxc"
        path = path.Replace("\", "/")
        ' lưu lệnh lisp 
        Dim ss As String = "(princ ""\nBy : http://cadtools.example/"")" & vbCrLf
        ss = ss & "(defun etype (e) ;;;Entity Type" & vbCrLf
        ss = ss & "(cdr (assoc 0 (entget e)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ";;;-------------------------------------------------" & vbCrLf
        ' wtxt creates a TEXT in the current style. It uses the style's fixed height, or, when
        ' that is 0, the last height stored in the style (group 42).
        ss = ss & "(defun wtxt (txt p / sty d h) ;;;Write txt on graphic screen, defaul setting" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "    sty (getvar ""textstyle"")" & vbCrLf
        ss = ss & "    d (tblsearch ""style"" sty)" & vbCrLf
        ss = ss & "    h (cdr (assoc 40 d))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (= h 0) (setq h (cdr (assoc 42 d))))" & vbCrLf
        ss = ss & "(entmake" & vbCrLf
        ss = ss & "    (list (cons 0 ""TEXT"") (cons 7 sty) (cons 1 txt) (cons 10 p) (cons 40 h) (assoc 41 d))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ";;;-------------------------------------------------" & vbCrLf
        ' incN adds dn to the number string n and keeps its zero padding when the result is no
        ' longer. "007"+1 gives "008". "099"+1 gives "100". "99"+1 gives "100", because a negative
        ' length difference adds no prefix.
        ss = ss & "(defun incN (n dn / n2 i n1) ;;;Increase number n" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "    n2 (itoa (+ dn (atoi n)))" & vbCrLf
        ss = ss & "    i (- (strlen n) (strlen n2))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (> i 0) (setq n1 (substr n 1 i)) (setq n1 """"))" & vbCrLf
        ss = ss & "(strcat n1 n2)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ";;;-------------------------------------------------" & vbCrLf
        ' incC moves the last character up by one character code, so "A" becomes "B". Passing "z"
        ' or "Z" produces "{" or "[". In that case the last created entity is erased and the
        ' command exits with an alert.
        ss = ss & "(defun incC (c / i c1 c2) ;;;Increase character c" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "    i (strlen c)" & vbCrLf
        ss = ss & "    c1 (substr c 1 (- i 1))" & vbCrLf
        ss = ss & "    c2 (chr (1+ (ascii (substr c i 1))))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (or (= c2 ""{"") (= c2 ""[""))" & vbCrLf
        ss = ss & "    (progn (command ""erase"" (entlast) """") (alert ""Over character!"") (exit))" & vbCrLf
        ss = ss & "    (strcat c1 c2)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ";;;============================" & vbCrLf
        ss = ss & "(defun C:OD( / cn dn c n p) ;;;Make OrDinal number with any format" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "    cn (getstring ""\nBegin at <1>: "" T)" & vbCrLf
        ss = ss & "    dn (getint ""\nIncrement <1>: "")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (not dn) (setq dn 1))" & vbCrLf
        ss = ss & "(if (= cn """") (setq cn ""1""))" & vbCrLf
        ' c is cn with trailing digits (and spaces) trimmed off, and n is what remains after
        ' removing c. "P-09" splits into c "P-" and n "09". When n is empty, the label is treated
        ' as letters.
        ss = ss & "(setq c (vl-string-right-trim ""0 1 2 3 4 5 6 7 8 9"" cn))" & vbCrLf
        ss = ss & "(setq n (vl-string-subst """" c cn))" & vbCrLf
        ' mode is set here but is not read in OD or the other commands shown.
        ss = ss & "(if (/= n """") (setq mode 1) (setq mode 0))" & vbCrLf
        ss = ss & "(while (setq p (getpoint ""\nBase point <exit>: ""))" & vbCrLf
        ss = ss & "    (wtxt cn p)" & vbCrLf
        ss = ss & "    (if (= n """") " & vbCrLf
        ' In letter mode a label ending in Z or z stops at once, before incC is called. In number
        ' mode only the numeric tail is increased and the prefix is kept.
        ss = ss & "        (if (wcmatch cn ""*[Zz]"") (progn (alert ""Over character!"") (exit)) (setq cn (incC cn)))" & vbCrLf
        ss = ss & "        (setq cn (strcat c (incN (vl-string-subst """" c cn) dn)))        " & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(princ)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ";;;============================" & vbCrLf
        ' C:TANG1 copies a picked template text to each new point and gives every copy the next
        ' label. The label is increased before it is written, so template "P-09" with step 1 gives
        ' copies "P-10", "P-11" and so on.
        ss = ss & "(defun C:TANG1( / e dn p1 cn c n p2 dat) ;;;Make Ordinal number. Copy from template" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "    e (car (entsel ""\nSelect template text:""))" & vbCrLf
        ss = ss & "    dn (getint ""\nIncrement <1>: "")" & vbCrLf
        ss = ss & "    p1 (getpoint ""\nBase point:"")" & vbCrLf
        ss = ss & "    cn (cdr (assoc 1 (entget e)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (not dn) (setq dn 1))" & vbCrLf
        ss = ss & "(if (= cn """") (setq cn ""1""))" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "    c (vl-string-right-trim ""0 1 2 3 4 5 6 7 8 9"" cn)" & vbCrLf
        ss = ss & "    n (vl-string-subst """" c cn)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ' getpoint with p1 draws a rubber band from the base point. An empty answer ends the loop.
        ss = ss & "(while (setq p2 (getpoint p1 ""\nNew point <exit>: ""))" & vbCrLf
        ss = ss & "    (command ""copy"" e """" p1 p2)" & vbCrLf
        ss = ss & "    (if (= n """") " & vbCrLf
        ss = ss & "        (setq cn (incC cn))" & vbCrLf
        ss = ss & "        (setq cn (strcat c (incN (vl-string-subst """" c cn) dn)))        " & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & "    (setq" & vbCrLf
        ' entlast is the copy just made by COPY, so only the new text's group 1 is replaced and
        ' the template keeps its value.
        ss = ss & "        dat (entget (entlast))" & vbCrLf
        ss = ss & "        dat (subst (cons 1 cn) (assoc 1 dat) dat)" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & "    (entmod dat)    " & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(princ)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ";;;============================" & vbCrLf
        ' C:oCA does the same as TANG1 for a block with attributes. It copies the whole insert and
        ' renumbers the first attribute that follows the copy.
        ss = ss & "(defun C:oCA( / e e0 dn p1 cn c n p2 dat) ;;;Make Ordinal number. Copy from Atttribute block" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "    e0 (car (entsel ""\nSelect attribute block:""))" & vbCrLf
        ' entnext of an insert gives its first attribute when it has one. The type test below
        ' stops the command when that entity is not an ATTRIB.
        ss = ss & "    e (entnext e0)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (/= (etype e) ""ATTRIB"") (progn (alert ""Object is not a Attribute Block!"") (exit)))" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "    dn (getint ""\nIncrement <1>: "")" & vbCrLf
        ss = ss & "    p1 (getpoint ""\nBase point:"")" & vbCrLf
        ss = ss & "    cn (cdr (assoc 1 (entget e)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (not dn) (setq dn 1))" & vbCrLf
        ss = ss & "(if (= cn """") (setq cn ""1""))" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "    c (vl-string-right-trim ""0 1 2 3 4 5 6 7 8 9"" cn)" & vbCrLf
        ss = ss & "    n (vl-string-subst """" c cn)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(while (setq p2 (getpoint p1 ""\nNew point <exit>: ""))" & vbCrLf
        ss = ss & "    (command ""copy"" e0 """" p1 p2)" & vbCrLf
        ss = ss & "    (if (= n """") " & vbCrLf
        ss = ss & "        (setq cn (incC cn))" & vbCrLf
        ss = ss & "        (setq cn (strcat c (incN (vl-string-subst """" c cn) dn)))        " & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & "    (setq" & vbCrLf
        ss = ss & "        dat (entget (entnext (entlast)))" & vbCrLf
        ss = ss & "        dat (subst (cons 1 cn) (assoc 1 dat) dat)" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & "    (entmod dat)" & vbCrLf
        ' REGEN makes the changed attribute value visible on the copied block.
        ss = ss & "    (command ""regen"")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(princ)" & vbCrLf
        ss = ss & ")" & vbCrLf
        Dim ghi As String = "sxCAD - Pham Quoc Norlazo - cadtools.example"
        ss = ss & "(grtext -1 """ & ghi & """)"
        Dim sWriter As New System.IO.StreamWriter(path, False)
        sWriter.Write(ss)
        sWriter.Close()
        'Gởi lệnh mới tạo xuống
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("(Load """ & path & """) _TANG1 ", True, False, False)
    End Sub
    ''' <summary>
    ''' CONG_SXCAD loads NHAN (product) and CONG1 (sum) for numeric texts, and starts CONG1.
    ''' </summary>
    <CommandMethod("CONG_SXCAD")> Public Sub CONGNHAN()
        Dim path As String = Return_App_Path() & "Data\Temp_lsp.sxc"
        path = path.Replace("\", "/")
        ' lưu lệnh lisp 
        Dim ss As String = "(princ ""\nBy : http://cadtools.example/"")" & vbCrLf
        ss = ss & "(defun CheckObj(e MyType) (equal (cdr (assoc 0 (entget e))) MyType))" & vbCrLf
        ' FilObj returns a new selection set holding only the entities of MyType, compared exactly
        ' with group 0. So "TEXT" keeps plain TEXT and drops MTEXT.
        ss = ss & "(defun FilObj(ss1 MyType / ss2 i e)" & vbCrLf
        ss = ss & "(setq ss2 (ssadd) i 0)" & vbCrLf
        ss = ss & "(repeat (sslength ss1)" & vbCrLf
        ss = ss & "(setq e (ssname ss1 i) i (1+ i))" & vbCrLf
        ss = ss & "(if (CheckObj e MyType) (ssadd e ss2) )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(eval ss2)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ' SelData repeats the selection until at least one TEXT is in it. It stores the result in
        ' ss, which is local to the calling command. AutoLISP scoping is dynamic, so the caller's
        ' ss is the one that gets set.
        ss = ss & "(defun SelData( / OK)" & vbCrLf
        ss = ss & "(setq OK nil)" & vbCrLf
        ss = ss & "(while (not OK)" & vbCrLf
        ss = ss & "(prompt ""\tCh\U+1ECDn text c\U+1EA7n t\U+00EDnh:"")" & vbCrLf
        ss = ss & "(setq ss (FilObj (ssget) ""TEXT""))" & vbCrLf
        ss = ss & "(if (> (sslength ss) 0) (setq OK T) (princ ""\n\U+0110\U+1ED1i t\U+01B0\U+1EE3ng ch\U+1ECDn kh\U+00F4ng ph\U+1EA3i Text!""))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ' WriteRes repeats the pick until a TEXT is chosen, then replaces its string with kq
        ' formatted by rtos under the current unit and precision settings.
        ss = ss & "(defun WriteRes(kq / OK e data)" & vbCrLf
        ss = ss & "(setq OK nil)" & vbCrLf
        ss = ss & "(while (not OK)" & vbCrLf
        ss = ss & "(setq e (car (entsel ""\tCh\U+1ECDn Text ghi k\U+1EBFt qu\U+1EA3:"")))" & vbCrLf
        ss = ss & "(if (CheckObj e ""TEXT"") (setq OK T) (princ ""\n\U+0110\U+1ED1i t\U+01B0\U+1EE3ng ch\U+1ECDn kh\U+00F4ng ph\U+1EA3i Text!""))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(entmod (subst (cons 1 (rtos kq)) (assoc 1 (setq data (entget e))) data))" & vbCrLf
        ss = ss & "(princ)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(defun C:NHAN( / i m e ss)" & vbCrLf
        ss = ss & "(SelData) (setq i 0 m 1.0)" & vbCrLf
        ' The product starts at 1.0. atof reads each text's leading number and gives 0 for a
        ' non-numeric text, so any such text makes the product 0.
        ss = ss & "(repeat (sslength ss) (setq e (ssname ss i) i (1+ i) m (* m (atof (cdr (assoc 1 (entget e)))))))" & vbCrLf
        ss = ss & "(WriteRes m)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(defun C:CONG1( / i s e ss)" & vbCrLf
        ss = ss & "(SelData) (setq i 0 s 0.0)" & vbCrLf
        ' The sum starts at 0.0. Texts "12.5" and "7" give 19.5, and a text with no number adds 0.
        ss = ss & "(repeat (sslength ss) (setq e (ssname ss i) i (1+ i) s (+ s (atof (cdr (assoc 1 (entget e)))))))" & vbCrLf
        ss = ss & "(WriteRes s)" & vbCrLf
        ss = ss & ")" & vbCrLf
        Dim ghi As String = "sxCAD - Pham Quoc Norlazo - cadtools.example"
        ss = ss & "(grtext -1 """ & ghi & """)"
        Dim sWriter As New System.IO.StreamWriter(path, False)
        sWriter.Write(ss)
        sWriter.Close()
        'Gởi lệnh mới tạo xuống
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("(Load """ & path & """) _CONG1 ", True, False, False)
    End Sub
    ''' <summary>
    ''' TT_SXCAD writes C:TT1, which cuts entities inside a crossing window at the places where they
    ''' intersect one another.
    ''' </summary>
    <CommandMethod("TT_SXCAD")> Public Sub CATDAMGIAO()
        Dim path As String = Return_App_Path() & "Data\Temp_lsp.sxc"
        path = path.Replace("\", "/")
        ' lưu lệnh lisp 
        Dim ss As String = "(princ ""\nBy : http://cadtools.example/"")" & vbCrLf
        ss = ss & "(defun c:TT1(/ p1 p2 ss ename1 ename2 tapgiao tapgiaodiem tapgiao2 tapgiaolay )          " & vbCrLf
        ss = ss & "(vl-load-com)          " & vbCrLf
        ' The outer loop runs as long as the user gives both a first point and an opposite corner,
        ' so one command can process several windows.
        ss = ss & "  (while (and (setq p1 (getpoint ""\nCh\U+1ECDn \U+0111i\U+1EC3m \U+0111\U+1EA7u:"") p2 (getcorner p1 ""\nCh\U+1ECDn \U+0111i\U+1EC3m cu\U+1ED1i:"")))          " & vbCrLf
        ss = ss & "  (if (setq ss (ssget ""c"" p1 p2))          " & vbCrLf
        ss = ss & "    (progn          " & vbCrLf
        ss = ss & "      (setq i 0 j 0)          " & vbCrLf
        ss = ss & "      (setq tapgiao nil tapgiaodiem nil tapgiao2 nil tapgiaolay nil)          " & vbCrLf
        ss = ss & "      (while (setq ename1 (ssname ss i))          " & vbCrLf
        ss = ss & " (while (setq ename2 (ssname ss j))         " & vbCrLf
        ss = ss & "    (setq giaodiem         " & vbCrLf
        ' Each entity in the window is tested against every entity in the same set, itself
        ' included. IntersectWith with mode 0 does not extend either object and returns nil when
        ' the pair does not meet.
        ss = ss & "      (vlax-invoke        " & vbCrLf
        ss = ss & "       (vlax-ename->vla-object ename1)       " & vbCrLf
        ss = ss & "          'IntersectWith       " & vbCrLf
        ss = ss & "       (vlax-ename->vla-object ename2) 0       " & vbCrLf
        ss = ss & "      )        " & vbCrLf
        ss = ss & "    )         " & vbCrLf
        ss = ss & "     (setq tapgiaodiem (append tapgiaodiem (list giaodiem)))        " & vbCrLf
        ss = ss & "   (setq j (1+ j))         " & vbCrLf
        ss = ss & " )         " & vbCrLf
        ' After the inner loop, all results for ename1 are moved into tapgiao and the per-pair
        ' list is cleared, so nothing carries over to the next entity.
        ss = ss & " (setq tapgiao (append tapgiao tapgiaodiem) tapgiaodiem nil)         " & vbCrLf
        ss = ss & " (setq i (1+ i) j 0)         " & vbCrLf
        ss = ss & "          " & vbCrLf
        ss = ss & "        (setq tapgiao2 nil)          " & vbCrLf
        ' nil results are dropped. Duplicates are found by comparing printed forms, so two points
        ' count as the same only when they print identically.
        ss = ss & "        (foreach x (vl-remove nil tapgiao)          " & vbCrLf
        ss = ss & "   (if (null (member (VL-PRINC-TO-STRING x) (mapcar 'VL-PRINC-TO-STRING tapgiao2)))         " & vbCrLf
        ss = ss & "     (setq tapgiao2 (append tapgiao2 (list x)))         " & vbCrLf
        ss = ss & "   )         " & vbCrLf
        ss = ss & "        )          " & vbCrLf
        ' Each entry pairs the entity with its intersection points, sorted by curve parameter from
        ' the far end of the curve towards its start.
        ss = ss & " (setq tapgiaolay (append tapgiaolay (list (list ename1         " & vbCrLf
        ss = ss & "       (vl-sort tapgiao2 '(lambda(x y)    " & vbCrLf
        ss = ss & "                (> (vlax-curve-getparamatpoint ename1 x)" & vbCrLf
        ss = ss & "             (vlax-curve-getparamatpoint ename1 y)" & vbCrLf
        ss = ss & "          )" & vbCrLf
        ss = ss & "            ) " & vbCrLf
        ss = ss & "       )   " & vbCrLf
        ss = ss & " ))))         " & vbCrLf
        ss = ss & " (setq tapgiao nil)         " & vbCrLf
        ss = ss & "      )          " & vbCrLf
        ss = ss & "    );progn          " & vbCrLf
        ss = ss & "  );if          " & vbCrLf
        ss = ss & "               " & vbCrLf
        ss = ss & "    (FOREACH x tapgiaolay          " & vbCrLf
        ss = ss & "      (setq i 0)          " & vbCrLf
        ss = ss & "       ;(while (<= i (/ (length (cadr x)) 2))          " & vbCrLf
        ' Only entities with an even number of points are cut, taking points in pairs (0,1), (2,3)
        ' and so on. Example: a line crossed at parameters 30 and 20 gives one pair, and BREAK
        ' removes the piece between them.
        ss = ss & "       (if (= 0 (rem (length (cadr x)) 2))          " & vbCrLf
        ss = ss & "         (Repeat (/ (length (cadr x)) 2)          " & vbCrLf
        ' A pair is skipped when either point lies within 0.001 of the curve's start point. _non
        ' stops object snap from moving the break points.
        ss = ss & "    (if  (and (null (equal (vlax-curve-getstartpoint (car x)) (nth (1+ i) (cadr x)) 0.001))         " & vbCrLf
        ss = ss & "        (null (equal (vlax-curve-getstartpoint (car x)) (nth i (cadr x)) 0.001))        " & vbCrLf
        ss = ss & "  )        " & vbCrLf
        ss = ss & "              (command ""._break"" (car x) ""_non"" (nth i (cadr x)) ""_non"" (nth (1+ i) (cadr x)))          " & vbCrLf
        ss = ss & "    )         " & vbCrLf
        ss = ss & "       (setq i (+ i 2))         " & vbCrLf
        ss = ss & "         )          " & vbCrLf
        ss = ss & "       )          " & vbCrLf
        ss = ss & "    )           " & vbCrLf
        ss = ss & ")          " & vbCrLf
        ss = ss & ")          " & vbCrLf
        Dim ghi As String = "sxCAD - Pham Quoc Norlazo - cadtools.example"
        ss = ss & "(grtext -1 """ & ghi & """)"
        Dim sWriter As New System.IO.StreamWriter(path, False)
        sWriter.Write(ss)
        sWriter.Close()
        'Gởi lệnh mới tạo xuống
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("(Load """ & path & """) _TT1 ", True, False, False)
    End Sub

    ''' <summary>
    ''' EDD11 loads five attribute-block commands (II, OF, edd2, SUM and SS) and starts edd2. They
    ''' work on blocks whose attributes are tagged SO1 to SO9, PHI, CDAI, SL1, SL2, SCK, TCD and
    ''' TLUONG.
    ''' </summary>
    <CommandMethod("EDD11")> Public Sub THONGKETHEP()
        Dim path As String = Return_App_Path() & "Data\Temp_lsp.sxc"
        path = path.Replace("\", "/")
        ' lưu lệnh lisp 
        Dim ss As String = "(princ ""\nBy : http://cadtools.example/"")" & vbCrLf
        ' C:II repeatedly takes a picked attribute and sets its text to "0", its flags (group 70)
        ' to 1, which is the invisible flag, and its group 72 to 0.
        ss = ss & "(defun C:II (/ TAM CLICK SOCHON PT1 SS EN EL SE SN SN1 SNHAP ME)" & vbCrLf
        ss = ss & "(command ""_.UNDO"" ""_GROUP"")" & vbCrLf
        ss = ss & "(setvar ""LUPREC"" 0)" & vbCrLf
        ' nentsel returns the attribute itself under the cursor. ssget at the same point returns
        ' the block insert, whose following entities are then walked.
        ss = ss & "(while (setq CLICK (nentsel))" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "SOCHON (entget(car CLICK))" & vbCrLf
        ss = ss & "PT1 (CAR(CDR CLICK))" & vbCrLf
        ss = ss & "SS (SSGET PT1)" & vbCrLf
        ss = ss & "EN (ssname SS 0)" & vbCrLf
        ss = ss & "EN (entnext EN)" & vbCrLf
        ss = ss & "EL '()" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(while" & vbCrLf
        ' The loop collects every attribute entity of the insert until SEQEND. The SEQEND's -2
        ' group names the owning insert (ME), which entupd then refreshes so the change shows.
        ss = ss & "(/= ""SEQEND""" & vbCrLf
        ss = ss & "(cdr(assoc 0 (entget EN)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq EL (append EL (list EN))" & vbCrLf
        ss = ss & "EN (entnext EN)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq SE EN" & vbCrLf
        ss = ss & "ME (cdr(assoc -2 (entget EN)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq SOCHON (subst (cons 70 1)(assoc 70 SOCHON) SOCHON)" & vbCrLf
        ss = ss & "SOCHON (subst (cons 1 ""0"")(assoc 1 SOCHON) SOCHON)" & vbCrLf
        ss = ss & "SOCHON (subst (cons 72 0)(assoc 72 SOCHON) SOCHON)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(entmod SOCHON) " & vbCrLf
        ss = ss & "(entupd ME) " & vbCrLf
        ss = ss & "(command ""_.UNDO"" ""_END"")" & vbCrLf
        ss = ss & "(princ)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf

        '2
        ss = ss & "(defun C:OF (/ COUNT SS EN EL SE SN SN1 ME NO1 NO2 NO3 NO4 NO5 NO6 NO7 NO8 NO9" & vbCrLf
        ss = ss & "SO1 SO2 SO3 SO4 SO5 SO6 SO7 SO8 SO9 SO10)" & vbCrLf
        ss = ss & "(command ""_.UNDO"" ""_GROUP"")" & vbCrLf
        ' C:OF goes through every block insert in the drawing and empties each SO1–SO9 attribute
        ' whose value reads as 0. Every insert is expected to carry all nine tags, since each one
        ' is fetched with entget.
        ss = ss & "(setq SS (ssget ""X"" (list (cons 0 ""INSERT""))))" & vbCrLf
        ss = ss & "(setq COUNT 0)" & vbCrLf
        ss = ss & "(repeat (sslength SS)" & vbCrLf
        ss = ss & "(setq " & vbCrLf
        ss = ss & "EN (ssname SS COUNT)" & vbCrLf
        ss = ss & "EN (entnext EN)" & vbCrLf
        ss = ss & "EL '()" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(while" & vbCrLf
        ss = ss & "(/= ""SEQEND""" & vbCrLf
        ss = ss & "(cdr(assoc 0 (entget EN)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq EL (append EL (list EN))" & vbCrLf
        ss = ss & "EN (entnext EN)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq SE EN" & vbCrLf
        ss = ss & "ME (cdr(assoc -2 (entget EN)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(foreach SN EL" & vbCrLf
        ' Attributes are found by tag (group 2), so their order inside the block does not matter.
        ' If a tag appears twice, the later one wins.
        ss = ss & "(setq" & vbCrLf
        ss = ss & "SN1 (entget SN)" & vbCrLf
        ss = ss & "SN1 (cdr(assoc 2 SN1))" & vbCrLf
        ss = ss & ") " & vbCrLf
        ss = ss & "(if (= SN1 ""SO1"")(setq NO1 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SO2"")(setq NO2 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SO3"")(setq NO3 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SO4"")(setq NO4 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SO5"")(setq NO5 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SO6"")(setq NO6 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SO7"")(setq NO7 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SO8"")(setq NO8 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SO9"")(setq NO9 SN)) " & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "NO1 (entget NO1)" & vbCrLf
        ss = ss & "NO2 (entget NO2)" & vbCrLf
        ss = ss & "NO3 (entget NO3)" & vbCrLf
        ss = ss & "NO4 (entget NO4)" & vbCrLf
        ss = ss & "NO5 (entget NO5)" & vbCrLf
        ss = ss & "NO6 (entget NO6)" & vbCrLf
        ss = ss & "NO7 (entget NO7)" & vbCrLf
        ss = ss & "NO8 (entget NO8)" & vbCrLf
        ss = ss & "NO9 (entget NO9)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setvar ""LUPREC"" 2) " & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "SO1 (atof (cdr(assoc 1 NO1)))" & vbCrLf
        ss = ss & "SO2 (atof (cdr(assoc 1 NO2)))" & vbCrLf
        ss = ss & "SO3 (atof (cdr(assoc 1 NO3)))" & vbCrLf
        ss = ss & "SO4 (atof (cdr(assoc 1 NO4)))" & vbCrLf
        ss = ss & "SO5 (atof (cdr(assoc 1 NO5)))" & vbCrLf
        ss = ss & "SO6 (atof (cdr(assoc 1 NO6)))" & vbCrLf
        ss = ss & "SO7 (atof (cdr(assoc 1 NO7)))" & vbCrLf
        ss = ss & "SO8 (atof (cdr(assoc 1 NO8)))" & vbCrLf
        ss = ss & "SO9 (atof (cdr(assoc 1 NO9)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ' A value that reads as zero is replaced with an empty string, which hides unused length
        ' fields. edd2 writes "0" back into the same fields.
        ss = ss & "(if (= SO1 0) (setq SO1 """"" & vbCrLf
        ss = ss & "NO1 (subst (cons 1 SO1)(assoc 1 NO1) NO1)" & vbCrLf
        ss = ss & ") " & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (= SO2 0) (setq SO2 """"" & vbCrLf
        ss = ss & "NO2 (subst (cons 1 SO2)(assoc 1 NO2) NO2)" & vbCrLf
        ss = ss & ") " & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (= SO3 0) (setq SO3 """"" & vbCrLf
        ss = ss & "NO3 (subst (cons 1 SO3)(assoc 1 NO3) NO3)" & vbCrLf
        ss = ss & ") " & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (= SO4 0) (setq SO4 """"" & vbCrLf
        ss = ss & "NO4 (subst (cons 1 SO4)(assoc 1 NO4) NO4)" & vbCrLf
        ss = ss & ") " & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (= SO5 0) (setq SO5 """"" & vbCrLf
        ss = ss & "NO5 (subst (cons 1 SO5)(assoc 1 NO5) NO5)" & vbCrLf
        ss = ss & ") " & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (= SO6 0) (setq SO6 """"" & vbCrLf
        ss = ss & "NO6 (subst (cons 1 SO6)(assoc 1 NO6) NO6)" & vbCrLf
        ss = ss & ") " & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (= SO7 0) (setq SO7 """"" & vbCrLf
        ss = ss & "NO7 (subst (cons 1 SO7)(assoc 1 NO7) NO7)" & vbCrLf
        ss = ss & ") " & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (= SO8 0) (setq SO8 """"" & vbCrLf
        ss = ss & "NO8 (subst (cons 1 SO8)(assoc 1 NO8) NO8)" & vbCrLf
        ss = ss & ") " & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (= SO9 0) (setq SO9 """"" & vbCrLf
        ss = ss & "NO9 (subst (cons 1 SO9)(assoc 1 NO9) NO9)" & vbCrLf
        ss = ss & ") " & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(entmod NO1)" & vbCrLf
        ss = ss & "(entmod NO2)" & vbCrLf
        ss = ss & "(entmod NO3)" & vbCrLf
        ss = ss & "(entmod NO4)" & vbCrLf
        ss = ss & "(entmod NO5)" & vbCrLf
        ss = ss & "(entmod NO6)" & vbCrLf
        ss = ss & "(entmod NO7) " & vbCrLf
        ss = ss & "(entmod NO8)" & vbCrLf
        ss = ss & "(entmod NO9)" & vbCrLf
        ss = ss & "(entupd ME) " & vbCrLf
        ss = ss & "(setq COUNT (+ COUNT 1))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(command ""_.UNDO"" ""_END"")" & vbCrLf
        ss = ss & "(princ)" & vbCrLf
        ss = ss & ")" & vbCrLf

        '3
        ss = ss & "(defun C:edd2 (/ DCL_ID TAM CLICK SOCHON PT1 SS EN EL SE SN SN1 SNHAP SNHAP1 ME NO1 NO2 NO3 NO4 NO5 NO6 NO7 NO8 NO9 NO10 SCK" & vbCrLf
        ss = ss & "SO1 SO2 SO3 SO4 SO5 SO6 SO7 SO8 SO9 S_SCK PHI CDAI SL1 SL2 TCD TLUONG S_PHI S_CDAI S_SL1 S_SL2 S_TCD S_TLUONG)" & vbCrLf
        ss = ss & "(command ""_.UNDO"" ""_GROUP"") " & vbCrLf
        ss = ss & "(setvar ""LUPREC"" 0)" & vbCrLf
        ss = ss & "(setvar ""CMDECHO"" 0)" & vbCrLf
        ss = ss & "(while (setq CLICK (nentsel))" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ' Here SOCHON holds only the entity name. It becomes the entity's data list further down.
        ss = ss & "SOCHON (car CLICK)" & vbCrLf
        ss = ss & "PT1 (CAR(CDR CLICK))" & vbCrLf
        ss = ss & "SS (SSGET PT1)" & vbCrLf
        ss = ss & "EN (ssname SS 0)" & vbCrLf
        ss = ss & "EN (entnext EN)" & vbCrLf
        ss = ss & "EL '()" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(while" & vbCrLf
        ss = ss & "(/= ""SEQEND""" & vbCrLf
        ss = ss & "(cdr(assoc 0 (entget EN)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq EL (append EL (list EN))" & vbCrLf
        ss = ss & "EN (entnext EN)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq SE EN" & vbCrLf
        ss = ss & "ME (cdr(assoc -2 (entget EN)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(foreach SN EL" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "SN1 (entget SN)" & vbCrLf
        ss = ss & "SN1 (cdr(assoc 2 SN1))" & vbCrLf
        ss = ss & ") " & vbCrLf
        ss = ss & "(if (= SN1 ""SHT"")(setq SHT SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SO1"")(setq NO1 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SO2"")(setq NO2 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SO3"")(setq NO3 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SO4"")(setq NO4 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SO5"")(setq NO5 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SO6"")(setq NO6 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SO7"")(setq NO7 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SO8"")(setq NO8 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SO9"")(setq NO9 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""PHI"")(setq PHI SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""CDAI"")(setq CDAI SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SL1"")(setq SL1 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SL2"")(setq SL2 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""TCD"")(setq TCD SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""TLUONG"")(setq TLUONG SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SCK"")(setq SCK SN))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setvar ""LUPREC"" 0) " & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "SOCHON (entget SOCHON)" & vbCrLf
        ss = ss & "SNHAP1(cdr(assoc 1 SOCHON))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ' A leading "%%c" (the diameter symbol code) is removed before editing. substr from 4 with
        ' length 10 keeps at most ten characters after it.
        ss = ss & "(if (= (substr SNHAP1 1 3) ""%%c"") (setq SNHAP1 (substr SNHAP1 4 10))) " & vbCrLf
        ' The stock acad_txtedit dialog from acad.dcl is used as a simple one-field editor. If it
        ' cannot be opened, the command exits.
        ss = ss & "(setq DCL_ID (load_dialog ""acad.dcl""))" & vbCrLf
        ss = ss & "(if (not (new_dialog ""acad_txtedit"" DCL_ID)) (exit))" & vbCrLf
        ss = ss & "(set_tile ""text_edit"" (rtos (atof SNHAP1)))" & vbCrLf
        ' The typed value is kept when the callback reports reason 1 (Enter) or 2 (the edit box
        ' lost focus); otherwise the original text is used.
        ss = ss & "(action_tile ""text_edit"" ""(if (or (= 1 $reason) (= 2 $reason))(setq SNHAP $value)(setq SNHAP SNHAP1))"")" & vbCrLf
        ' SNHAP is set to the original value before the dialog starts, so closing the dialog
        ' without a qualifying edit leaves the value unchanged.
        ss = ss & "(setq SNHAP SNHAP1)" & vbCrLf
        ss = ss & "(start_dialog)" & vbCrLf
        ss = ss & "(unload_dialog DCL_ID)" & vbCrLf
        ' An empty entry falls back to the full original string, %%c prefix included, so an
        ' attribute cannot be blanked here.
        ss = ss & "(if (= SNHAP """")(setq SNHAP (cdr(assoc 1 SOCHON))))" & vbCrLf
        ss = ss & "(if (= (substr SNHAP 1 3) ""%%c"") (setq SNHAP (substr SNHAP 4 10)))" & vbCrLf
        ' PHI is still an entity name at this point, so this compares the PHI attribute's tag with
        ' the picked attribute's tag. The diameter prefix is added back only when the PHI value
        ' itself was edited.
        ss = ss & "(if (= (cdr(assoc 2 (entget PHI))) (cdr(assoc 2 SOCHON)))" & vbCrLf
        ss = ss & "(setq SNHAP (Strcat ""%%c"" SNHAP ))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq SOCHON (subst (cons 1 SNHAP)(assoc 1 SOCHON) SOCHON))" & vbCrLf
        ss = ss & "(entmod SOCHON) " & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "NO1 (entget NO1)" & vbCrLf
        ss = ss & "NO2 (entget NO2)" & vbCrLf
        ss = ss & "NO3 (entget NO3)" & vbCrLf
        ss = ss & "NO4 (entget NO4)" & vbCrLf
        ss = ss & "NO5 (entget NO5)" & vbCrLf
        ss = ss & "NO6 (entget NO6)" & vbCrLf
        ss = ss & "NO7 (entget NO7)" & vbCrLf
        ss = ss & "NO8 (entget NO8)" & vbCrLf
        ss = ss & "NO9 (entget NO9)" & vbCrLf
        ss = ss & "PHI (entget PHI)" & vbCrLf
        ss = ss & "CDAI (entget CDAI)" & vbCrLf
        ss = ss & "SL1 (entget SL1)" & vbCrLf
        ss = ss & "SL2 (entget SL2)" & vbCrLf
        ss = ss & "TCD (entget TCD)" & vbCrLf
        ss = ss & "TLUONG (entget TLUONG)" & vbCrLf
        ss = ss & "SCK (entget SCK)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setvar ""LUPREC"" 0)" & vbCrLf
        ' SL2 is SL1 times SCK, and an SCK that reads as 0 counts as 1. With LUPREC 0, SL1 4 and
        ' SCK 3 write "12".
        ss = ss & "(setq S_SL1 (atof (cdr(assoc 1 SL1)))" & vbCrLf
        ss = ss & "S_SCK (atof (cdr(assoc 1 SCK)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (= S_SCK 0) (setq S_SCK 1))" & vbCrLf
        ss = ss & "(setq " & vbCrLf
        ss = ss & "S_SL2 (* S_SL1 S_SCK)" & vbCrLf
        ss = ss & "S_SL2 (rtos S_SL2)" & vbCrLf
        ss = ss & "SL2 (subst (cons 1 S_SL2)(assoc 1 SL2) SL2)" & vbCrLf
        ss = ss & ") " & vbCrLf
        ss = ss & "(entmod SL2) " & vbCrLf
        ' CDAI is the sum of the nine SO values. Blank fields count as 0, so 1200, 1300 and seven
        ' blanks give "2500".
        ss = ss & "(setq" & vbCrLf
        ss = ss & "SO1 (atof (cdr(assoc 1 NO1)))" & vbCrLf
        ss = ss & "SO2 (atof (cdr(assoc 1 NO2)))" & vbCrLf
        ss = ss & "SO3 (atof (cdr(assoc 1 NO3)))" & vbCrLf
        ss = ss & "SO4 (atof (cdr(assoc 1 NO4)))" & vbCrLf
        ss = ss & "SO5 (atof (cdr(assoc 1 NO5)))" & vbCrLf
        ss = ss & "SO6 (atof (cdr(assoc 1 NO6)))" & vbCrLf
        ss = ss & "SO7 (atof (cdr(assoc 1 NO7)))" & vbCrLf
        ss = ss & "SO8 (atof (cdr(assoc 1 NO8)))" & vbCrLf
        ss = ss & "SO9 (atof (cdr(assoc 1 NO9)))" & vbCrLf
        ss = ss & "S_CDAI (+ SO1 SO2 SO3 SO4 SO5 SO6 SO7 SO8 SO9)" & vbCrLf
        ss = ss & "S_CDAI (rtos S_CDAI)" & vbCrLf
        ss = ss & "CDAI (subst (cons 1 S_CDAI)(assoc 1 CDAI) CDAI)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(entmod CDAI)" & vbCrLf
        ' Every SO that read as zero, and SCK when it is zero, is rewritten as "0", the reverse of
        ' OF.
        ss = ss & "(if (= SO1 0) (setq NO1 (subst (cons 1 ""0"")(assoc 1 NO1) NO1)))" & vbCrLf
        ss = ss & "(if (= SO2 0) (setq NO2 (subst (cons 1 ""0"")(assoc 1 NO2) NO2)))" & vbCrLf
        ss = ss & "(if (= SO3 0) (setq NO3 (subst (cons 1 ""0"")(assoc 1 NO3) NO3)))" & vbCrLf
        ss = ss & "(if (= SO4 0) (setq NO4 (subst (cons 1 ""0"")(assoc 1 NO4) NO4)))" & vbCrLf
        ss = ss & "(if (= SO5 0) (setq NO5 (subst (cons 1 ""0"")(assoc 1 NO5) NO5)))" & vbCrLf
        ss = ss & "(if (= SO6 0) (setq NO6 (subst (cons 1 ""0"")(assoc 1 NO6) NO6)))" & vbCrLf
        ss = ss & "(if (= SO7 0) (setq NO7 (subst (cons 1 ""0"")(assoc 1 NO7) NO7)))" & vbCrLf
        ss = ss & "(if (= SO8 0) (setq NO8 (subst (cons 1 ""0"")(assoc 1 NO8) NO8)))" & vbCrLf
        ss = ss & "(if (= SO9 0) (setq NO9 (subst (cons 1 ""0"")(assoc 1 NO9) NO9)))" & vbCrLf
        ss = ss & "(if (= S_SCK 0) (setq SCK (subst (cons 1 ""0"")(assoc 1 SCK) SCK)))" & vbCrLf
        ss = ss & "(entmod NO1)" & vbCrLf
        ss = ss & "(entmod NO2)" & vbCrLf
        ss = ss & "(entmod NO3)" & vbCrLf
        ss = ss & "(entmod NO4)" & vbCrLf
        ss = ss & "(entmod NO5)" & vbCrLf
        ss = ss & "(entmod NO6)" & vbCrLf
        ss = ss & "(entmod NO7)" & vbCrLf
        ss = ss & "(entmod NO8)" & vbCrLf
        ss = ss & "(entmod NO9)" & vbCrLf
        ss = ss & "(entmod SCK)" & vbCrLf
        ' TCD is read from the SL2 and CDAI texts just written, so their rounding carries into it.
        ' TCD = CDAI × SL2 / 1000 with one decimal: 2500 and 12 give "30.0".
        ss = ss & "(setvar ""LUPREC"" 1)" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "S_CDAI (atof (cdr(assoc 1 CDAI)))" & vbCrLf
        ss = ss & "S_SL2 (atof (cdr(assoc 1 SL2)))" & vbCrLf
        ss = ss & "S_TCD (/ (* S_CDAI S_SL2) 1000)" & vbCrLf
        ss = ss & "S_TCD (rtos S_TCD)" & vbCrLf
        ss = ss & "TCD (subst (cons 1 S_TCD)(assoc 1 TCD) TCD)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(entmod TCD)" & vbCrLf
        ss = ss & "(setvar ""LUPREC"" 2)" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ' The PHI text without its %%c prefix is divided by 1000. The result is squared,
        ' multiplied by π/4 and by 7850, and then by TCD read back from its text. "%%c16" and TCD
        ' 30 give about 1.578 × 30, written as "47.35" with LUPREC 2.
        ss = ss & "S_PHI (atof (substr (cdr(assoc 1 PHI)) 4 10))" & vbCrLf
        ss = ss & "S_PHI (/ S_PHI 1000)" & vbCrLf
        ss = ss & "TLTHEP (/ (* pi S_PHI S_PHI) 4)" & vbCrLf
        ss = ss & "TLTHEP (* 7850 TLTHEP)" & vbCrLf
        ss = ss & "S_TCD (atof (cdr(assoc 1 TCD)))" & vbCrLf
        ss = ss & "S_TLUONG (* TLTHEP S_TCD) " & vbCrLf
        ss = ss & "S_TLUONG (rtos S_TLUONG)" & vbCrLf
        ss = ss & "TLUONG (subst (cons 1 S_TLUONG)(assoc 1 TLUONG) TLUONG)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(entmod TLUONG) " & vbCrLf
        ss = ss & "(entupd ME) " & vbCrLf
        ss = ss & "(command ""_.UNDO"" ""_END"")" & vbCrLf
        ss = ss & "(princ)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf

        '4
        ss = ss & "(defun C:SUM (/ COUNT SS EN EL SE SN SN1 ME PHI TLUONG S_PHI S_TLUONG" & vbCrLf
        ss = ss & "TL6 TL8 TL10 TL12 TL14 TL16 TL18 TL20 TL22 TL25 TL28 TL30 TL32 TL36 TL38 TL40" & vbCrLf
        ss = ss & "CD6 CD8 CD10 CD12 CD14 CD16 CD18 CD20 CD22 CD25 CD28 CD30 CD32 CD36 CD38 CD40 " & vbCrLf
        ss = ss & "SPHI STL SCD X_TL X_TL0 X_CD P1 P2 P3 HSHH ST)" & vbCrLf
        ss = ss & "(command ""_.UNDO"" ""_GROUP"")" & vbCrLf
        ss = ss & "(setvar ""LUPREC"" 0)" & vbCrLf
        ss = ss & "(setvar ""CMDECHO"" 0)" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "TL6 0" & vbCrLf
        ss = ss & "TL8 0" & vbCrLf
        ss = ss & "TL10 0" & vbCrLf
        ss = ss & "TL12 0" & vbCrLf
        ss = ss & "TL14 0" & vbCrLf
        ss = ss & "TL16 0" & vbCrLf
        ss = ss & "TL18 0" & vbCrLf
        ss = ss & "TL20 0" & vbCrLf
        ss = ss & "TL22 0" & vbCrLf
        ss = ss & "TL25 0" & vbCrLf
        ss = ss & "TL28 0" & vbCrLf
        ss = ss & "TL30 0" & vbCrLf
        ss = ss & "TL32 0" & vbCrLf
        ss = ss & "TL36 0" & vbCrLf
        ss = ss & "TL38 0" & vbCrLf
        ss = ss & "TL40 0" & vbCrLf
        ss = ss & "SPHI '()" & vbCrLf
        ss = ss & "STL '()" & vbCrLf
        ss = ss & "SCD '()" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq SS (ssget))" & vbCrLf
        ' ssget with "P" reuses the selection just made and keeps only block inserts, so other
        ' picked objects are ignored.
        ss = ss & "(setq SS (ssget ""P"" (list (cons 0 ""INSERT""))))" & vbCrLf
        ss = ss & "(setq COUNT 0)" & vbCrLf
        ss = ss & "(repeat (sslength SS)" & vbCrLf
        ss = ss & "(setq " & vbCrLf
        ss = ss & "EN (ssname SS COUNT)" & vbCrLf
        ss = ss & "EN (entnext EN)" & vbCrLf
        ss = ss & "EL '()" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(while" & vbCrLf
        ss = ss & "(/= ""SEQEND""" & vbCrLf
        ss = ss & "(cdr(assoc 0 (entget EN)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq EL (append EL (list EN))" & vbCrLf
        ss = ss & "EN (entnext EN)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq SE EN" & vbCrLf
        ss = ss & "ME (cdr(assoc -2 (entget EN)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(foreach SN EL" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "SN1 (entget SN)" & vbCrLf
        ss = ss & "SN1 (cdr(assoc 2 SN1))" & vbCrLf
        ss = ss & ") " & vbCrLf
        ss = ss & "(if (= SN1 ""PHI"")(setq PHI SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""TLUONG"")(setq TLUONG SN))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "PHI (entget PHI)" & vbCrLf
        ss = ss & "TLUONG (entget TLUONG)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setvar ""LUPREC"" 2) " & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "S_TLUONG (atof (cdr(assoc 1 TLUONG)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ' PHI must match one of these exact strings, such as "%%c16". Any other diameter is not
        ' added to any total.
        ss = ss & "(if (= (cdr(assoc 1 PHI)) ""%%c6"") (setq TL6 (+ S_TLUONG TL6)))" & vbCrLf
        ss = ss & "(if (= (cdr(assoc 1 PHI)) ""%%c8"") (setq TL8 (+ S_TLUONG TL8)))" & vbCrLf
        ss = ss & "(if (= (cdr(assoc 1 PHI)) ""%%c10"") (setq TL10 (+ S_TLUONG TL10)))" & vbCrLf
        ss = ss & "(if (= (cdr(assoc 1 PHI)) ""%%c12"") (setq TL12 (+ S_TLUONG TL12)))" & vbCrLf
        ss = ss & "(if (= (cdr(assoc 1 PHI)) ""%%c14"") (setq TL14 (+ S_TLUONG TL14)))" & vbCrLf
        ss = ss & "(if (= (cdr(assoc 1 PHI)) ""%%c16"") (setq TL16 (+ S_TLUONG TL16)))" & vbCrLf
        ss = ss & "(if (= (cdr(assoc 1 PHI)) ""%%c18"") (setq TL18 (+ S_TLUONG TL18)))" & vbCrLf
        ss = ss & "(if (= (cdr(assoc 1 PHI)) ""%%c20"") (setq TL20 (+ S_TLUONG TL20)))" & vbCrLf
        ss = ss & "(if (= (cdr(assoc 1 PHI)) ""%%c22"") (setq TL22 (+ S_TLUONG TL22)))" & vbCrLf
        ss = ss & "(if (= (cdr(assoc 1 PHI)) ""%%c25"") (setq TL25 (+ S_TLUONG TL25)))" & vbCrLf
        ss = ss & "(if (= (cdr(assoc 1 PHI)) ""%%c28"") (setq TL28 (+ S_TLUONG TL28)))" & vbCrLf
        ss = ss & "(if (= (cdr(assoc 1 PHI)) ""%%c30"") (setq TL30 (+ S_TLUONG TL30)))" & vbCrLf
        ss = ss & "(if (= (cdr(assoc 1 PHI)) ""%%c32"") (setq TL32 (+ S_TLUONG TL32)))" & vbCrLf
        ss = ss & "(if (= (cdr(assoc 1 PHI)) ""%%c36"") (setq TL36 (+ S_TLUONG TL36)))" & vbCrLf
        ss = ss & "(if (= (cdr(assoc 1 PHI)) ""%%c38"") (setq TL38 (+ S_TLUONG TL38)))" & vbCrLf
        ss = ss & "(if (= (cdr(assoc 1 PHI)) ""%%c40"") (setq TL40 (+ S_TLUONG TL40)))" & vbCrLf
        ss = ss & "(setq COUNT (+ COUNT 1))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setvar ""LUPREC"" 0)" & vbCrLf
        ' HHMD is a global, so the percentage entered last time is the default. It starts at 0 on
        ' the first run.
        ss = ss & "(if (= HHMD NIL)(setq HHMD 0))" & vbCrLf
        ss = ss & "(princ ""Nh\U+1EADp h\U+1EC7 s\U+1ED1 hao h\U+1EE5t"")" & vbCrLf
        ss = ss & "(princ "" <"")" & vbCrLf
        ss = ss & "(princ HHMD)" & vbCrLf
        ss = ss & "(princ ""%>:"")" & vbCrLf
        ss = ss & "(setq HSHH (getreal))" & vbCrLf
        ss = ss & "(if (= HSHH NIL)(setq HSHH HHMD))" & vbCrLf
        ss = ss & "(setq HHMD HSHH)" & vbCrLf
        ss = ss & "(setvar ""LUPREC"" 2) " & vbCrLf
        ' Each total is increased by the percentage, so 5% on 200 gives 210. A total of 0 stays 0
        ' and is left out of the table below.
        ss = ss & "(setq HSHH (/ HSHH 100)" & vbCrLf
        ss = ss & "TL6 (+ (* TL6 HSHH) TL6)" & vbCrLf
        ss = ss & "TL8 (+ (* TL8 HSHH) TL8)" & vbCrLf
        ss = ss & "TL10 (+ (* TL10 HSHH) TL10)" & vbCrLf
        ss = ss & "TL12 (+ (* TL12 HSHH) TL12)" & vbCrLf
        ss = ss & "TL14 (+ (* TL14 HSHH) TL14)" & vbCrLf
        ss = ss & "TL16 (+ (* TL16 HSHH) TL16)" & vbCrLf
        ss = ss & "TL18 (+ (* TL18 HSHH) TL18)" & vbCrLf
        ss = ss & "TL20 (+ (* TL20 HSHH) TL20)" & vbCrLf
        ss = ss & "TL22 (+ (* TL22 HSHH) TL22)" & vbCrLf
        ss = ss & "TL25 (+ (* TL25 HSHH) TL25)" & vbCrLf
        ss = ss & "TL28 (+ (* TL28 HSHH) TL28)" & vbCrLf
        ss = ss & "TL30 (+ (* TL30 HSHH) TL30)" & vbCrLf
        ss = ss & "TL32 (+ (* TL32 HSHH) TL32)" & vbCrLf
        ss = ss & "TL36 (+ (* TL36 HSHH) TL36)" & vbCrLf
        ss = ss & "TL38 (+ (* TL38 HSHH) TL38)" & vbCrLf
        ss = ss & "TL40 (+ (* TL40 HSHH) TL40)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ' Each nonzero total is divided by a fixed factor for its diameter to give a length, for
        ' example TL10 61.7 / 0.617 = 100. The three lists grow together in diameter order, so
        ' their positions line up.
        ss = ss & "(if (/= TL6 0) (setq CD6 (/ TL6 0.222)" & vbCrLf
        ss = ss & "STL (append STL (list (rtos TL6)))" & vbCrLf
        ss = ss & "SPHI (append SPHI (list ""%%c6""))" & vbCrLf
        ss = ss & "SCD (append SCD (list (rtos CD6)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (/= TL8 0) (setq CD8 (/ TL8 0.395)" & vbCrLf
        ss = ss & "STL (append STL (list (rtos TL8)))" & vbCrLf
        ss = ss & "SPHI (append SPHI (list ""%%c8""))" & vbCrLf
        ss = ss & "SCD (append SCD (list (rtos CD8)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (/= TL10 0) (setq CD10 (/ TL10 0.617)" & vbCrLf
        ss = ss & "STL (append STL (list (rtos TL10)))" & vbCrLf
        ss = ss & "SPHI (append SPHI (list ""%%c10""))" & vbCrLf
        ss = ss & "SCD (append SCD (list (rtos CD10)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (/= TL12 0) (setq CD12 (/ TL12 0.888)" & vbCrLf
        ss = ss & "STL (append STL (list (rtos TL12)))" & vbCrLf
        ss = ss & "SPHI (append SPHI (list ""%%c12""))" & vbCrLf
        ss = ss & "SCD (append SCD (list (rtos CD12)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (/= TL14 0) (setq CD14 (/ TL14 1.208)" & vbCrLf
        ss = ss & "STL (append STL (list (rtos TL14)))" & vbCrLf
        ss = ss & "SPHI (append SPHI (list ""%%c14""))" & vbCrLf
        ss = ss & "SCD (append SCD (list (rtos CD14)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (/= TL16 0) (setq CD16 (/ TL16 1.578)" & vbCrLf
        ss = ss & "STL (append STL (list (rtos TL16)))" & vbCrLf
        ss = ss & "SPHI (append SPHI (list ""%%c16""))" & vbCrLf
        ss = ss & "SCD (append SCD (list (rtos CD16)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (/= TL18 0) (setq CD18 (/ TL18 1.998)" & vbCrLf
        ss = ss & "STL (append STL (list (rtos TL18)))" & vbCrLf
        ss = ss & "SPHI (append SPHI (list ""%%c18""))" & vbCrLf
        ss = ss & "SCD (append SCD (list (rtos CD18)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (/= TL20 0) (setq CD20 (/ TL20 2.466)" & vbCrLf
        ss = ss & "STL (append STL (list (rtos TL20)))" & vbCrLf
        ss = ss & "SPHI (append SPHI (list ""%%c20""))" & vbCrLf
        ss = ss & "SCD (append SCD (list (rtos CD20)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (/= TL22 0) (setq CD22 (/ TL22 2.984)" & vbCrLf
        ss = ss & "STL (append STL (list (rtos TL22)))" & vbCrLf
        ss = ss & "SPHI (append SPHI (list ""%%c22""))" & vbCrLf
        ss = ss & "SCD (append SCD (list (rtos CD22)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (/= TL25 0) (setq CD25 (/ TL25 3.850)" & vbCrLf
        ss = ss & "STL (append STL (list (rtos TL25)))" & vbCrLf
        ss = ss & "SPHI (append SPHI (list ""%%c25""))" & vbCrLf
        ss = ss & "SCD (append SCD (list (rtos CD25)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (/= TL28 0) (setq CD28 (/ TL28 4.830)" & vbCrLf
        ss = ss & "STL (append STL (list (rtos TL28)))" & vbCrLf
        ss = ss & "SPHI (append SPHI (list ""%%c28""))" & vbCrLf
        ss = ss & "SCD (append SCD (list (rtos CD28)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (/= TL30 0) (setq CD30 (/ TL30 5.550)" & vbCrLf
        ss = ss & "STL (append STL (list (rtos TL30)))" & vbCrLf
        ss = ss & "SPHI (append SPHI (list ""%%c30""))" & vbCrLf
        ss = ss & "SCD (append SCD (list (rtos CD30)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (/= TL32 0) (setq CD32 (/ TL32 6.313)" & vbCrLf
        ss = ss & "STL (append STL (list (rtos TL32)))" & vbCrLf
        ss = ss & "SPHI (append SPHI (list ""%%c32""))" & vbCrLf
        ss = ss & "SCD (append SCD (list (rtos CD32)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (/= TL36 0) (setq CD36 (/ TL36 7.990)" & vbCrLf
        ss = ss & "STL (append STL (list (rtos TL36)))" & vbCrLf
        ss = ss & "SPHI (append SPHI (list ""%%c36""))" & vbCrLf
        ss = ss & "SCD (append SCD (list (rtos CD36)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (/= TL38 0) (setq CD38 (/ TL38 8.901)" & vbCrLf
        ss = ss & "STL (append STL (list (rtos TL38)))" & vbCrLf
        ss = ss & "SPHI (append SPHI (list ""%%c38""))" & vbCrLf
        ss = ss & "SCD (append SCD (list (rtos CD38)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (/= TL40 0) (setq CD40 (/ TL40 9.866)" & vbCrLf
        ss = ss & "STL (append STL (list (rtos TL40)))" & vbCrLf
        ss = ss & "SPHI (append SPHI (list ""%%c40""))" & vbCrLf
        ss = ss & "SCD (append SCD (list (rtos CD40)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ") " & vbCrLf
        ' LUPREC is raised here, after all the rtos calls above. The strings in STL and SCD
        ' therefore keep the two decimals set earlier.
        ss = ss & "(setvar ""LUPREC"" 6)" & vbCrLf
        ss = ss & "(setq tam (getvar ""OSMODE"")) " & vbCrLf
        ss = ss & "(setq P1 (getpoint ""\nCh\U+1ECDn \U+0111i\U+1EC3m ch\U+00E8n""))" & vbCrLf
        ss = ss & "(setvar ""OSMODE"" 0)" & vbCrLf
        ss = ss & "(setq ST (getvar ""TEXTSTYLE"")) " & vbCrLf
        ' The table text uses a style named TKCT, which must already exist in the drawing. The
        ' previous style is restored at the end.
        ss = ss & "(setvar ""TEXTSTYLE"" ""TKCT"") " & vbCrLf
        ' Each column is 1800 units wide. Picking (0,0) puts the first separator from (1800,0) to
        ' (1800,-1500). The diameter label is right-aligned at (1650,-400), the length at
        ' (1650,-900) and the total at (1650,-1400).
        ss = ss & "(setq PT1 (polar P1 0 1800))" & vbCrLf
        ss = ss & "(setq PT2 (polar PT1 (/ pi 2) -1500))" & vbCrLf
        ss = ss & "(setq P1 (polar P1 (/ pi 2) -400))" & vbCrLf
        ss = ss & "(setq P1 (polar P1 0 850))" & vbCrLf
        ss = ss & "(setq P2 (polar P1 (/ pi 2) -1000))" & vbCrLf
        ss = ss & "(setq P2 (polar P2 0 800))" & vbCrLf
        ss = ss & "(setq P3 (polar P1 (/ pi 2) -500))" & vbCrLf
        ss = ss & "(setq P3 (polar P3 0 800))" & vbCrLf
        ss = ss & "(setq P1 (polar P1 0 800))" & vbCrLf
        ss = ss & "(foreach X_TL0 SPHI" & vbCrLf
        ' Only the diameter labels get an explicit height. The total and length texts accept the
        ' defaults offered for height and rotation.
        ss = ss & "(command ""TEXT"" ""R"" P1 166.47 """" X_TL0)" & vbCrLf
        ss = ss & " (command ""LINE"" PT1 PT2 """")" & vbCrLf
        ss = ss & "(setq PT1 (polar PT1 0 1800))" & vbCrLf
        ss = ss & "(setq PT2 (polar PT1 (/ pi 2) -1500))" & vbCrLf
        ss = ss & "(setq P1 (polar P1 0 1800))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(foreach X_TL STL" & vbCrLf
        ss = ss & "(command ""TEXT"" ""R"" P2 """" """" X_TL)" & vbCrLf
        ss = ss & "(setq P2 (polar P2 0 1800))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(foreach X_CD SCD" & vbCrLf
        ss = ss & "(command ""TEXT"" ""R"" P3 """" """" X_CD)" & vbCrLf
        ss = ss & "(setq P3 (polar P3 0 1800))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setvar ""TEXTSTYLE"" ST)" & vbCrLf
        ss = ss & "(setvar ""OSMODE"" tam) " & vbCrLf
        ss = ss & "(command ""_.UNDO"" ""_END"")" & vbCrLf
        ss = ss & "(princ)" & vbCrLf
        ss = ss & ")" & vbCrLf
        '5
        ss = ss & "(defun C:SS (/ COUNT TAM CLICK SOCHON PT1 SS EN EL SE SN SN1 SNHAP ME" & vbCrLf
        ss = ss & "SCK PHI CDAI SL1 SL2 TCD TLUONG S_SCK S_PHI S_CDAI S_SL1 S_SL2 S_TCD S_TLUONG)" & vbCrLf
        ss = ss & "(command ""_.UNDO"" ""_GROUP"")" & vbCrLf
        ss = ss & "(setvar ""LUPREC"" 0)" & vbCrLf
        ss = ss & "(setvar ""CMDECHO"" 0)" & vbCrLf
        ss = ss & "(setq SS (ssget))" & vbCrLf
        ss = ss & "(setq SS (ssget ""P"" (list (cons 0 ""INSERT""))))" & vbCrLf
        ss = ss & "(setq COUNT 0)" & vbCrLf
        ss = ss & "(princ ""Nh\U+1EADp s\U+1ED1 l\U+01B0\U+1EE3ng c\U+1EA5u ki\U+1EC7n"")" & vbCrLf
        ss = ss & "(princ ""<"")" & vbCrLf
        ' CKMD is a global that remembers the last count, with 1 on the first run. Enter at getint
        ' keeps it.
        ss = ss & "(if (= CKMD NIL)(setq CKMD 1))" & vbCrLf
        ss = ss & "(princ CKMD)" & vbCrLf
        ss = ss & "(princ "">:"")" & vbCrLf
        ss = ss & "(setq S_SCK (getint))" & vbCrLf
        ss = ss & "(if (= S_SCK NIL)(setq S_SCK CKMD))" & vbCrLf
        ss = ss & "(setq CKMD S_SCK)" & vbCrLf
        ss = ss & "(repeat (sslength SS)" & vbCrLf
        ss = ss & "(setq " & vbCrLf
        ss = ss & "EN (ssname SS COUNT)" & vbCrLf
        ss = ss & "EN (entnext EN)" & vbCrLf
        ss = ss & "EL '()" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & "(while" & vbCrLf
        ss = ss & "(/= ""SEQEND""" & vbCrLf
        ss = ss & "(cdr(assoc 0 (entget EN)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq EL (append EL (list EN))" & vbCrLf
        ss = ss & "EN (entnext EN)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq SE EN" & vbCrLf
        ss = ss & "ME (cdr(assoc -2 (entget EN)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(foreach SN EL" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "SN1 (entget SN)" & vbCrLf
        ss = ss & "SN1 (cdr(assoc 2 SN1))" & vbCrLf
        ss = ss & ") " & vbCrLf
        ss = ss & "(if (= SN1 ""PHI"")(setq PHI SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""CDAI"")(setq CDAI SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SL1"")(setq SL1 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SL2"")(setq SL2 SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""TCD"")(setq TCD SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""TLUONG"")(setq TLUONG SN))" & vbCrLf
        ss = ss & "(if (= SN1 ""SCK"")(setq SCK SN))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "PHI (entget PHI)" & vbCrLf
        ss = ss & "CDAI (entget CDAI)" & vbCrLf
        ss = ss & "SL1 (entget SL1)" & vbCrLf
        ss = ss & "SL2 (entget SL2)" & vbCrLf
        ss = ss & "TCD (entget TCD)" & vbCrLf
        ss = ss & "TLUONG (entget TLUONG)" & vbCrLf
        ss = ss & "SCK (entget SCK)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setvar ""LUPREC"" 0)" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ' rtos also accepts the integer count. With LUPREC 0, 3 becomes "3".
        ss = ss & "S_SCK (rtos S_SCK)" & vbCrLf
        ss = ss & "SCK (subst (cons 1 S_SCK)(assoc 1 SCK) SCK)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(entmod SCK) " & vbCrLf
        ss = ss & "(setq S_SL1 (atof (cdr(assoc 1 SL1)))" & vbCrLf
        ss = ss & "S_SCK (atof (cdr(assoc 1 SCK)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (= S_SCK 0) (setq S_SCK 1))" & vbCrLf
        ss = ss & "(setq " & vbCrLf
        ss = ss & "S_SL2 (* S_SL1 S_SCK)" & vbCrLf
        ss = ss & "S_SL2 (rtos S_SL2)" & vbCrLf
        ss = ss & "SL2 (subst (cons 1 S_SL2)(assoc 1 SL2) SL2)" & vbCrLf
        ss = ss & ") " & vbCrLf
        ss = ss & "(entmod SL2) " & vbCrLf
        ss = ss & "(setvar ""LUPREC"" 1)" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "S_CDAI (atof (cdr(assoc 1 CDAI)))" & vbCrLf
        ss = ss & "S_SL2 (atof (cdr(assoc 1 SL2)))" & vbCrLf
        ss = ss & "S_TCD (/ (* S_CDAI S_SL2) 1000)" & vbCrLf
        ss = ss & "S_TCD (rtos S_TCD)" & vbCrLf
        ss = ss & "TCD (subst (cons 1 S_TCD)(assoc 1 TCD) TCD)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(entmod TCD) " & vbCrLf
        ss = ss & "(setvar ""LUPREC"" 2)" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "S_PHI (atof (substr (cdr(assoc 1 PHI)) 4 10))" & vbCrLf
        ss = ss & "S_PHI (/ S_PHI 1000)" & vbCrLf
        ss = ss & "TLTHEP (/ (* pi S_PHI S_PHI) 4)" & vbCrLf
        ss = ss & "TLTHEP (* 7850 TLTHEP)" & vbCrLf
        ss = ss & "S_TCD (atof (cdr(assoc 1 TCD)))" & vbCrLf
        ss = ss & "S_TLUONG (* TLTHEP S_TCD) " & vbCrLf
        ss = ss & "S_TLUONG (rtos S_TLUONG)" & vbCrLf
        ss = ss & "TLUONG (subst (cons 1 S_TLUONG)(assoc 1 TLUONG) TLUONG)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(entmod TLUONG) " & vbCrLf
        ss = ss & "(entupd ME)" & vbCrLf
        ss = ss & "(setq COUNT (+ COUNT 1))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(command ""_.UNDO"" ""_END"")" & vbCrLf
        ss = ss & "(princ)" & vbCrLf
        ss = ss & ")" & vbCrLf
        Dim ghi As String = "sxCAD - Pham Quoc Norlazo - cadtools.example"
        ss = ss & "(grtext -1 """ & ghi & """)"
        Dim sWriter As New System.IO.StreamWriter(path, False)
        sWriter.Write(ss)
        sWriter.Close()
        'Gởi lệnh mới tạo xuống
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' The queued name _EDD2 starts the function defined as C:edd2, because AutoLISP symbol
        ' names are not case-sensitive.
        acDoc.SendStringToExecute("(Load """ & path & """) _EDD2 ", True, False, False)
    End Sub
    ''' <summary>
    ''' ND_SXCAD writes C:ND1, which copies the string of one picked entity into every selected
    ''' TEXT.
    ''' </summary>
    <CommandMethod("ND_SXCAD")> Public Sub THAYCHU()
        Dim path As String = Return_App_Path() & "Data\Temp_lsp.sxc"
        path = path.Replace("\", "/")
        ' lưu lệnh lisp 
        Dim ss As String = "(princ ""\nBy : http://cadtools.example/"")" & vbCrLf
        ss = ss & "(defun c:ND1 (/ Ename Elist Msg Oldtext Oldlist Newtext Newlist)" & vbCrLf
        ' This ss2ent is defined inside ND1, so it is redefined each time ND1 runs. The cond gives
        ' a count of 0 for a nil set.
        ss = ss & "(defun ss2ent (ss / sodt index lstent)" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "sodt (cond" & vbCrLf
        ss = ss & "(ss (sslength ss))" & vbCrLf
        ss = ss & "(t 0)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "index 0" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(repeat sodt" & vbCrLf
        ss = ss & "(setq ent (ssname ss index)" & vbCrLf
        ss = ss & "index (1+ index)" & vbCrLf
        ss = ss & "lstent (cons ent lstent)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(reverse lstent)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(prompt ""\nCh\U+1ECDn text c\U+1EA7n thay \U+0111\U+1ED5i"")" & vbCrLf
        ss = ss & "(setq ssEname (ssget '((0 . ""TEXT""))))" & vbCrLf
        ' When nothing is selected, only a message is shown and no text changes.
        ss = ss & "(if (not ssEname)" & vbCrLf
        ss = ss & "(prompt ""\nCh\U+01B0a ch\U+1ECDn \U+0111\U+1ED1i t\U+01B0\U+1EE3ng"")" & vbCrLf
        ss = ss & "(progn" & vbCrLf
        ss = ss & "(prompt ""\nCh\U+1ECDn text \U+0111\U+1ED5i"")" & vbCrLf
        ss = ss & "(setq lstEname (ss2ent ssEname))" & vbCrLf
        ss = ss & "(setq Newtext (car (entsel)))" & vbCrLf
        ss = ss & "(setq Newtext (entget Newtext))" & vbCrLf
        ss = ss & "(setq Newtext (assoc 1 Newtext))" & vbCrLf
        ss = ss & "(setq Newtext (cdr Newtext))" & vbCrLf
        ' Newlist is built once and placed into each selected text, replacing that text's own
        ' group 1 pair.
        ss = ss & "(setq Newlist (cons '1 Newtext))" & vbCrLf
        ss = ss & "(foreach Ename lstEname" & vbCrLf
        ss = ss & "(setq Elist (entget Ename))" & vbCrLf
        ss = ss & "(setq Oldlist (assoc 1 Elist))" & vbCrLf
        ss = ss & "(setq Oldtext (cdr Oldlist))" & vbCrLf
        ss = ss & "(setq Elist (subst Newlist Oldlist Elist))" & vbCrLf
        ss = ss & "(entmod Elist)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(princ)" & vbCrLf
        ss = ss & ")" & vbCrLf
        Dim ghi As String = "sxCAD - Pham Quoc Norlazo - cadtools.example"
        ss = ss & "(grtext -1 """ & ghi & """)"
        Dim sWriter As New System.IO.StreamWriter(path, False)
        sWriter.Write(ss)
        sWriter.Close()
        'Gởi lệnh mới tạo xuống
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("(Load """ & path & """) _ND1 ", True, False, False)
    End Sub
    ''' <summary>
    ''' CA_SXCAD writes C:CA1, which draws a break-line symbol as one polyline between two picked
    ''' points.
    ''' </summary>
    <CommandMethod("CA_SXCAD")> Public Sub NETCAT()
        Dim path As String = Return_App_Path() & "Data\Temp_lsp.sxc"
        path = path.Replace("\", "/")
        ' lưu lệnh lisp 
        Dim ss As String = "(princ ""\nBy : http://cadtools.example/"")" & vbCrLf
        ss = ss & "(defun C:CA1 (/ pt1 pt2 goc kcach pt3 pt4 pt5 pt6 pt7 pt8)" & vbCrLf
        ss = ss & "(setq v (getvar ""osmode""))" & vbCrLf
        ss = ss & "(setq pt1 (getpoint ""\nCh\U+1ECDn \U+0111i\U+1EC3m \U+0111\U+1EA7u""))" & vbCrLf
        ss = ss & "(setq pt2 (getpoint ""\nCh\U+1ECDn \U+0111i\U+1EC3m cu\U+1ED1i"" pt1))" & vbCrLf
        ss = ss & "(command ""osnap"" ""none"")" & vbCrLf
        ss = ss & "(setq goc (angle pt1 pt2))" & vbCrLf
        ss = ss & "(setq kcach (distance pt1 pt2))" & vbCrLf
        ' All offsets are 5% of the picked length. For (0,0) to (100,0): pt3 is (45,0), pt4
        ' (55,0), pt5 (45,5), pt6 (55,-5), and the ends extend to pt7 (-5,0) and pt8 (105,0).
        ss = ss & "(setq pt3 (polar pt1 goc (- (/ kcach 2) (* KCACH 0.05))))" & vbCrLf
        ss = ss & "(setq pt4 (polar pt1 goc (+ (/ kcach 2) (* KCACH 0.05))))" & vbCrLf
        ss = ss & "(setq pt5 (polar pt3 (+ (/ PI 2) goc)   (* KCACH 0.05)))" & vbCrLf
        ss = ss & "(setq pt6 (polar pt4 (- goc (/ PI 2))    (* KCACH 0.05)))" & vbCrLf
        ss = ss & "(setq pt7 (polar pt1 (+ goc pi) (* KCACH 0.05)));OK" & vbCrLf
        ss = ss & "(setq pt8 (polar pt2  goc  (* KCACH 0.05)));OK" & vbCrLf
        ' LAYER makes layer 0 current and sets its colour to 252. The two empty strings accept the
        ' default layer for the colour and then end the command.
        ss = ss & "(command ""layer"" ""m"" ""0"" ""c"" ""252"" """""""")" & vbCrLf
        ' The vertex order runs from the extended start through the zigzag to the extended end,
        ' giving a straight line with one Z-shaped notch in the middle.
        ss = ss & "(command ""pline""  pt7 pt1 pt3 pt5 pt6 pt4 pt2 pt8 """")" & vbCrLf
        ss = ss & "(setvar ""osmode"" v ))" & vbCrLf
        Dim ghi As String = "sxCAD - Pham Quoc Norlazo - cadtools.example"
        ss = ss & "(grtext -1 """ & ghi & """)"
        Dim sWriter As New System.IO.StreamWriter(path, False)
        sWriter.Write(ss)
        sWriter.Close()
        'Gởi lệnh mới tạo xuống
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("(Load """ & path & """) _CA1 ", True, False, False)
    End Sub
    ''' <summary>
    ''' NN_SXCAD writes C:nn1, which joins selected lines, arcs and open polylines with the objects
    ''' touching them by running PEDIT.
    ''' </summary>
    <CommandMethod("NN_SXCAD")> Public Sub Noiline()
        Dim path As String = Return_App_Path() & "Data\Temp_lsp.sxc"
        path = path.Replace("\", "/")
        ' lưu lệnh lisp , nối Line thành PLine
        Dim ss As String = "(princ ""\nBy : http://cadtools.example/"")" & vbCrLf
        ss = ss & "(defun c:nn1 (/ tdt ssdt sodt index)" & vbCrLf
        ss = ss & "(defun ObjName (ssdt /)" & vbCrLf
        ss = ss & "(cdr (assoc '0 (entget ssdt)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(defun MoPL (ssdt /)" & vbCrLf
        ' MoPL is true only when the polyline's group 70 flags are exactly 0, so closed polylines
        ' and any other flagged ones are not joined.
        ss = ss & "(= (cdr (assoc '70 (entget ssdt))) 0)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(defun NoiPL (ssdt /)" & vbCrLf
        ss = ss & "(if (MoPL ssdt)" & vbCrLf
        ss = ss & "(command "".PEDIT"" ssdt ""J"" ""All"" """" ""X"")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(defun NoiLC (ssdt /)" & vbCrLf
        ' For a line or an arc, PEDIT first asks whether to turn it into a polyline. The "Y"
        ' answers that before Join All, and X leaves PEDIT.
        ss = ss & "(command "".PEDIT"" ssdt ""Y"" ""J"" ""All"" """" ""X"")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "tdt  (ssget)" & vbCrLf
        ss = ss & "sodt (sslength tdt)" & vbCrLf
        ss = ss & "index 0" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(repeat sodt" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "ssdt (ssname tdt index)" & vbCrLf
        ss = ss & "index (1+ index)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (or (= (Objname ssdt) ""LWPOLYLINE"")" & vbCrLf
        ss = ss & "(= (Objname ssdt) ""POLYLINE"")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(NoiPL ssdt)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (or (= (Objname ssdt) ""LINE"") (= (Objname ssdt) ""ARC""))" & vbCrLf
        ss = ss & "(NoiLC ssdt)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(princ)" & vbCrLf
        ss = ss & ")" & vbCrLf
        Dim ghi As String = "sxCAD - Pham Quoc Norlazo - cadtools.example"
        ss = ss & "(grtext -1 """ & ghi & """)"
        Dim sWriter As New System.IO.StreamWriter(path, False)
        sWriter.Write(ss)
        sWriter.Close()
        'Gởi lệnh mới tạo xuống
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("(Load """ & path & """) _nn1 ", True, False, False)
    End Sub
    ''' <summary>
    ''' TTBV_SXCAD1 writes C:ttbv1, which numbers one attribute across selected copies of a block,
    ''' from top to bottom and then left to right.
    ''' </summary>
    <CommandMethod("TTBV_SXCAD1")> Public Sub Danhthutubanve()
        Dim path As String = Return_App_Path() & "Data\Temp_lsp.sxc"
        path = path.Replace("\", "/")
        ' lưu lệnh lisp 
        Dim ss As String = "(princ ""\nBy : http://cadtools.example/"")" & vbCrLf
        ss = ss & "(defun c:ttbv1 (/ ans ins lst blkName tagName ent);Block Order" & vbCrLf
        ss = ss & "(vl-load-com)" & vbCrLf
        ' The pick is repeated until nentsel lands on an attribute. Its owner (group 330) gives
        ' the block name, and its group 2 gives the tag to fill.
        ss = ss & "(while (not (and" & vbCrLf
        ss = ss & "(setq ent (car (nentsel ""\nCh\U+1ECDn Text c\U+1EA7n \U+0111\U+00E1nh s\U+1ED1 th\U+1EE9 t\U+1EF1 :"")))" & vbCrLf
        ss = ss & "(if ent (eq (cdr (assoc 0 (entget ent))) ""ATTRIB"") ) ) )" & vbCrLf
        ss = ss & "(princ ""\nKh\U+00F4ng \U+0111\U+00FAng \U+0111\U+1ED1i t\U+01B0\U+1EE3ng Text Att"") )" & vbCrLf
        ss = ss & "(setq blkName (cdr (assoc 2 (entget (cdr (assoc 330 (entget ent))))))" & vbCrLf
        ss = ss & "tagName (cdr (assoc 2 (entget ent))) )" & vbCrLf
        ss = ss & "" & vbCrLf
        ' initget 1 refuses an empty answer, so Yes or No must be given. prefix and stt are
        ' globals, so the last prefix and the next number are offered again.
        ss = ss & "(initget 1 ""Yes No"")" & vbCrLf
        ss = ss & "(setq x (getkword ""\nB\U+1EA1n c\U+00F3 mu\U+1ED1n nh\U+1EADp ti\U+1EC1n t\U+1ED1 kh\U+00F4ng ? (Yes or No) ""))" & vbCrLf
        ss = ss & "(if (= x ""Yes"")" & vbCrLf
        ss = ss & "(progn" & vbCrLf
        ss = ss & "(or prefix (setq prefix ""KC-""))" & vbCrLf
        ss = ss & "(setq ans (getstring t (strcat ""\nNh\U+1EADp ti\U+1EC1n t\U+1ED1 <<""prefix "">> :"")))" & vbCrLf
        ss = ss & "(if (/= ans """")(setq prefix ans)) )" & vbCrLf
        ss = ss & "(setq prefix """"))" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & "(or stt (setq stt 1))" & vbCrLf
        ' initget 6 refuses zero and negative numbers. Numbers below 10 get one leading zero: 3
        ' with prefix "KC-" gives "KC-03", and 12 gives "KC-12".
        ss = ss & "(initget 6)" & vbCrLf
        ss = ss & "(setq ans (getint (strcat ""\nNh\U+1EADp s\U+1ED1 b\U+1EAFt \U+0111\U+1EA7u <<""(itoa stt) "">> :"")))" & vbCrLf
        ss = ss & "(if ans (setq stt ans))" & vbCrLf
        ss = ss & "(if (> stt 9)" & vbCrLf
        ss = ss & "(setq str (strcat prefix (itoa stt)))" & vbCrLf
        ss = ss & "(setq str (strcat prefix ""0"" (itoa stt))) )" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & "(princ ""\nCh\U+1ECDn c\U+00E1c khung t\U+00EAn c\U+1EA7n \U+0111\U+00E1nh s\U+1ED1 th\U+1EE9 t\U+1EF1"")" & vbCrLf
        ' The filter keeps only inserts of the same block that have attributes (group 66 set to
        ' 1).
        ss = ss & "(if (ssget(list (cons 0 ""INSERT"")(cons 66 1)(cons 2 blkName)))" & vbCrLf
        ss = ss & "(progn" & vbCrLf
        ss = ss & "(vlax-for e (vla-get-ActiveSelectionSet (vla-get-ActiveDocument (vlax-get-Acad-Object)))" & vbCrLf
        ss = ss & "(setq ins (vlax-safearray->list (variant-value (vla-get-InsertionPoint e)))" & vbCrLf
        ss = ss & "lst (cons (list e ins)lst)) )" & vbCrLf
        ' Inserts are sorted with higher Y first. Only when two have exactly the same Y does the
        ' smaller X come first.
        ss = ss & "(setq lst (vl-sort lst '(lambda (x y) (or (> (cadr (cadr x)) (cadr (cadr y)))" & vbCrLf
        ss = ss & "(and (< (car (cadr x)) (car (cadr y)))" & vbCrLf
        ss = ss & "(= (cadr (cadr x)) (cadr (cadr y))) ) ) ) ))" & vbCrLf
        ss = ss & "(foreach e (append (mapcar 'car lst) )" & vbCrLf
        ss = ss & "(foreach Att (vlax-invoke e 'GetAttributes)" & vbCrLf
        ss = ss & "(if (= (vla-get-TagString att) tagName)" & vbCrLf
        ss = ss & "(vla-put-TextString att str) ))" & vbCrLf
        ' stt ends one past the last number used, so the next run continues the sequence by
        ' default.
        ss = ss & "(setq stt (+ 1 stt))" & vbCrLf
        ss = ss & "(if (> stt 9)" & vbCrLf
        ss = ss & "(setq str (strcat prefix (itoa stt)))" & vbCrLf
        ss = ss & "(setq str (strcat prefix ""0"" (itoa stt))) ) ) ) )" & vbCrLf
        ss = ss & "(princ))" & vbCrLf
        Dim ghi As String = "sxCAD - Pham Quoc Norlazo - cadtools.example"
        ss = ss & "(grtext -1 """ & ghi & """)"
        Dim sWriter As New System.IO.StreamWriter(path, False)
        sWriter.Write(ss)
        sWriter.Close()
        'Gởi lệnh mới tạo xuống
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("(Load """ & path & """) _ttbv1 ", True, False, False)
    End Sub
    ''' <summary>
    ''' A2E1_SXCAD1 writes C:A2E1, which exports selected TEXT to a CSV file. Texts on about the
    ''' same line go into one row, left to right.
    ''' </summary>
    <CommandMethod("A2E_SXCAD1")> Public Sub TextToExcel()
        Dim path As String = Return_App_Path() & "Data\Temp_lsp.sxc"
        path = path.Replace("\", "/")
        ' Xuất text ra file csv
        Dim ss As String = "(princ ""\nBy : http://cadtools.example/"")" & vbCrLf
        ss = ss & "(defun c:A2E1 ( / hangdau)" & vbCrLf
        ' csvcell quotes a value only when it contains a comma or a double quote, and doubles
        ' every quote inside it. The text 5"x is written as "5""x".
        ss = ss & "(defun csvcell (str / pos)" & vbCrLf
        ss = ss & "(if (wcmatch str ""*[`,\""]*"")" & vbCrLf
        ss = ss & "(progn" & vbCrLf
        ss = ss & "(setq pos 0)" & vbCrLf
        ss = ss & "(while (setq pos (vl-string-position 34 str pos))" & vbCrLf
        ' After each quote is doubled, the search resumes two characters later so the inserted
        ' quote is not found again.
        ss = ss & "(setq str (vl-string-subst ""\""\"""" ""\"""" str pos) pos (+ pos 2))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(strcat ""\"""" str ""\"""")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "str" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ' Two texts count as one row when their Y values differ by no more than fuzz. Rows run
        ' from the highest Y down, and cells within a row from the lowest X up.
        ss = ss & "(defun sosanh (e1 e2 / p1 p2)" & vbCrLf
        ss = ss & "(setq p1 (car e1)" & vbCrLf
        ss = ss & "p2 (car e2)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(if (equal (cadr p1) (cadr p2) fuzz)" & vbCrLf
        ss = ss & "(< (car p1) (car p2))" & vbCrLf
        ss = ss & "(> (cadr p1) (cadr p2))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "ss (ssget '((0 . ""TEXT"")))" & vbCrLf
        ' ss2ent is defined further down the same file. The whole file is loaded before A2E1 runs,
        ' so the helper exists by then.
        ss = ss & "lst (ss2ent ss)" & vbCrLf
        ss = ss & "lst (mapcar '(lambda (e) (cons (cdr (assoc 10 (entget e))) (cdr (assoc 1 (entget e))))) lst)" & vbCrLf
        ' The row tolerance is the height of the first selected text. Texts at Y 10 and 10.2 with
        ' height 1 share a row.
        ss = ss & "caotext (cdr (assoc 40 (entget (ssname ss 0))))" & vbCrLf
        ss = ss & "fuzz (* caotext 1.0)" & vbCrLf
        ss = ss & "lst (vl-sort lst 'sosanh)" & vbCrLf
        ss = ss & "index 1" & vbCrLf
        ss = ss & "oldy nil" & vbCrLf
        ' getfiled with flag 1 opens a save dialog for a new .csv file. The file is opened for
        ' writing, which replaces any existing content.
        ss = ss & "fn (getfiled ""Chon file de save"" """" ""csv"" 1)" & vbCrLf
        ss = ss & "fid (open fn ""w"")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(foreach e lst" & vbCrLf
        ' A cell on the same row is preceded by a comma. A new row starts with a newline, except
        ' before the very first cell, which is what hangdau tracks. Texts A and B at Y 10 and C at
        ' Y 0 give "A,B", then "C".
        ss = ss & "(if (equal oldy (cadr (car e)) fuzz)" & vbCrLf
        ss = ss & "(progn" & vbCrLf
        ss = ss & "(princ "","" fid)" & vbCrLf
        ss = ss & "(setq index (1+ index))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(progn" & vbCrLf
        ss = ss & "(if hangdau" & vbCrLf
        ss = ss & "(progn" & vbCrLf
        ss = ss & "(setq index 1)" & vbCrLf
        ss = ss & "(princ ""\n"" fid)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(setq hangdau t)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(princ (csvcell (cdr e)) fid)" & vbCrLf
        ss = ss & "(setq oldy (cadr (car e)))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(close fid)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & "(defun ss2ent (ss / sodt index lstent)" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ss = ss & "sodt (if ss" & vbCrLf
        ss = ss & "(sslength ss)" & vbCrLf
        ss = ss & "0" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "index 0" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(repeat sodt" & vbCrLf
        ss = ss & "(setq ent (ssname ss index)" & vbCrLf
        ss = ss & "index (1+ index)" & vbCrLf
        ss = ss & "lstent (cons ent lstent)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(reverse lstent)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(princ)" & vbCrLf
        Dim ghi As String = "sxCAD - Pham Quoc Norlazo - cadtools.example"
        ss = ss & "(grtext -1 """ & ghi & """)"
        Dim sWriter As New System.IO.StreamWriter(path, False)
        sWriter.Write(ss)
        sWriter.Close()
        'Gởi lệnh mới tạo xuống
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("(Load """ & path & """) _A2E1 ", True, False, False)
    End Sub
    ''' <summary>
    ''' XAT_SXCAD1 writes C:XAT1, which turns block attributes into plain TEXT and explodes inserts
    ''' with equal X and Y scale.
    ''' </summary>
    <CommandMethod("XAT_SXCAD1")> Public Sub TextATT2text()
        Dim path As String = Return_App_Path() & "Data\Temp_lsp.sxc"
        path = path.Replace("\", "/")
        ' Chuyển text thuộc tính của block thành text thường
        Dim ss As String = "(princ ""\nBy : http://cadtools.example/"")" & vbCrLf
        ss = ss & "(DEFUN C:XAT1(/ QQ?L Q@@ QQJ Q%@ Q0$L Q$$L QO$L Q|$L Q%$L)" & vbCrLf
        ss = ss & "(DEFUN Q%$L(/ Q01 Q?OL QJOL Q@OL QQOL)" & vbCrLf
        ' QQOL returns the value stored under a group code in an entity list.
        ss = ss & "(DEFUN QQOL(Q|0L QLOL)(CDR(ASSOC Q|0L QLOL)))" & vbCrLf
        ss = ss & "(DEFUN Q@OL(/ Q&OL Q1OL Q#OL Q0OL Q$OL QOOL Q|OL)" & vbCrLf
        ' While Q@OL runs, its own error handler prints any message except a plain cancel and puts
        ' the previous handler back.
        ss = ss & "(DEFUN Q|OL(Q@J)" & vbCrLf
        ss = ss & "(IF(/= Q@J""Function cancelled"")(PRINC(STRCAT""\nError: ""Q@J)))" & vbCrLf
        ss = ss & "(SETQ *ERROR* Q&OL)" & vbCrLf
        ss = ss & "(PRINC)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(SETQ Q&OL *ERROR* *ERROR* Q|OL Q1OL T QOOL(quote Q$OL))" & vbCrLf
        ' The filter built here is a list with the single pair (0 . "ATTDEF"). The ssget "x" call
        ' then finds every attribute-definition entity in the drawing, and ERASE with P removes
        ' that set.
        ss = ss & "(SETQ Q1OL Q|$L)(SETQ Q#OL 0)(INITGET 1)(SETQ Q0OL""ATTDEF"")" & vbCrLf
        ss = ss & "(IF Q0OL(SETQ Q$OL(CONS(CONS Q#OL Q0OL)Q$OL)))" & vbCrLf
        ss = ss & "(SETQ QOOL(SSGET""x""(EVAL QOOL)))" & vbCrLf
        ss = ss & "(IF(/= NIL QOOL)(COMMAND""erase""""P""""""))" & vbCrLf
        ss = ss & "(SETQ *ERROR* Q&OL)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(IF(=""INSERT""(CDR(ASSOC 0(SETQ Q|$L(ENTGET(SSNAME Q0$L QO$L))))))" & vbCrLf
        ss = ss & "(PROGN" & vbCrLf
        ss = ss & "(SETQ Q?OL(QQOL -1 Q|$L))(SETQ Q01 1)" & vbCrLf
        ' Starting from the insert, entities are walked until SEQEND. Attribute conversion stops
        ' after thirteen attributes because Q01 is counted up only for ATTRIB entities.
        ss = ss & "(WHILE(AND(SETQ Q?OL(ENTNEXT Q?OL))(<= Q01 13))" & vbCrLf
        ss = ss & "(SETQ QJOL(ENTGET Q?OL))" & vbCrLf
        ss = ss & "(IF(/=""SEQEND""(QQOL 0 QJOL))" & vbCrLf
        ss = ss & "(IF(=""ATTRIB""(QQOL 0 QJOL))" & vbCrLf
        ss = ss & "(PROGN" & vbCrLf
        ' The attribute rotation (group 50, radians) is converted to degrees for the TEXT command.
        ' π/2 becomes 90.
        ss = ss & "(SETQ Q|@J(* 180(/(CDR(ASSOC 50 QJOL))PI)))" & vbCrLf
        ' The new TEXT copies the attribute's point, height, rotation and value. The attribute is
        ' then marked invisible (flag 1) so only the new text shows.
        ss = ss & "(COMMAND""TEXT""(CDR(ASSOC 10 QJOL))(CDR(ASSOC 40 QJOL))" & vbCrLf
        ss = ss & "Q|@J(CDR(ASSOC 1 QJOL)))" & vbCrLf
        ss = ss & "(ENTUPD(CDR(ASSOC -1(ENTMOD(SUBST(CONS 70 1)" & vbCrLf
        ss = ss & "(ASSOC 70 QJOL)QJOL)))))" & vbCrLf
        ss = ss & "(SETQ Q01(+ Q01 1))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ' The insert is exploded only when its X and Y scale factors match. Q@OL then erases the
        ' attribute definitions that show up as loose entities.
        ss = ss & "(IF(=(QQOL 41 Q|$L)(QQOL 42 Q|$L))(COMMAND""EXPLODE""(QQOL -1 Q|$L)))" & vbCrLf
        ss = ss & "(Q@OL)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ' CMDECHO, BLIPMODE, OSMODE and the error handler are saved and replaced, and the work is
        ' wrapped in an UNDO group so it can be undone in one step.
        ss = ss & "(SETQ Q@@(GETVAR""cmdecho"")QQJ *ERROR* *ERROR* AI_ERROR Q%@(GETVAR""blipmode"")QQ?L(GETVAR""osmode""))" & vbCrLf
        ss = ss & "(SETVAR""cmdecho""0)(SETVAR""OSMODE""0)(SETVAR""blipmode""0)" & vbCrLf
        ss = ss & "(COMMAND""UNDO""""_GROUP"")(SETQ Q0$L(SSGET))" & vbCrLf
        ss = ss & "(IF Q0$L" & vbCrLf
        ss = ss & "(PROGN" & vbCrLf
        ss = ss & "(PROMPT"" "")" & vbCrLf
        ss = ss & "(SETQ QO$L 0 Q$$L(SSLENGTH Q0$L))" & vbCrLf
        ss = ss & "(WHILE(< QO$L Q$$L)" & vbCrLf
        ' Each selected insert is passed to Q%$L through Q|$L and the index QO$L, which Q%$L reads
        ' again. Other entity types are skipped, and a running count is printed.
        ss = ss & "(IF(=""INSERT""(CDR(ASSOC 0(SETQ Q|$L(ENTGET(SSNAME Q0$L QO$L))))))(PROGN(Q%$L)))" & vbCrLf
        ss = ss & "(PROMPT""\10\10\10\10\10\10\10\10\10\10\10\10\10\10\10\10\10\10\10\10\10ENTITY No.   "")" & vbCrLf
        ss = ss & "(PRINC QO$L)" & vbCrLf
        ss = ss & "(PRINC)" & vbCrLf
        ss = ss & "(SETQ QO$L(1+ QO$L))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(SETVAR""OSMODE""QQ?L)(SETVAR""blipmode""Q%@)" & vbCrLf
        ss = ss & "(COMMAND""UNDO""""_END"")(SETQ *ERROR* QQJ)(SETVAR""cmdecho""Q@@)" & vbCrLf
        ss = ss & "(PRINC)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(princ)" & vbCrLf
        Dim ghi As String = "sxCAD - Pham Quoc Norlazo - cadtools.example"
        ss = ss & "(grtext -1 """ & ghi & """)"
        Dim sWriter As New System.IO.StreamWriter(path, False)
        sWriter.Write(ss)
        sWriter.Close()
        'Gởi lệnh mới tạo xuống
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("(Load """ & path & """) _XAT1 ", True, False, False)
    End Sub
    ''' <summary>
    ''' TKBLOCK_SXCAD loads a block-counting program with a settings command. It starts TKBLOCK1,
    ''' which counts inserts by effective name and reports them as a table, text file, CSV file or
    ''' command-line list.
    ''' </summary>
    <CommandMethod("TKBLOCK_SXCAD")> Public Sub COUNT_BLOCK()
        Dim path As String = Return_App_Path() & "Data\Temp_lsp.sxc"
        path = path.Replace("\", "/")
        ' Thống kê số lượng block
        Dim ss As String = "(princ ""\nBy : http://cadtools.example/"")" & vbCrLf
        ss = ss & "(setq" & vbCrLf
        ' count:defaults lists each setting symbol with its default value. The config file stores
        ' the values one per line in this order, so adding or reordering entries changes how
        ' existing files are read.
        ss = ss & "    count:version ""1-5""" & vbCrLf
        ss = ss & "    count:defaults" & vbCrLf
        ss = ss & "   '(" & vbCrLf
        ss = ss & "        (out ""tab"")" & vbCrLf
        ss = ss & "        (tg1 ""1"")" & vbCrLf
        ss = ss & "        (tg2 ""1"")" & vbCrLf
        ss = ss & "        (tg3 ""1"")" & vbCrLf
        ss = ss & "        (ed1 ""Block Data"")" & vbCrLf
        ss = ss & "        (ed2 ""Preview"")" & vbCrLf
        ss = ss & "        (ed3 ""Block Name"")" & vbCrLf
        ss = ss & "        (ed4 ""Count"")" & vbCrLf
        ss = ss & "        (srt ""blk"")" & vbCrLf
        ss = ss & "        (ord ""asc"")" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & "" & vbCrLf
        ' count:fixdir turns forward slashes into backslashes and strips trailing backslashes, so
        ' a folder can always have "\\name" added to it.
        ss = ss & "(defun count:fixdir ( dir )" & vbCrLf
        ss = ss & "    (vl-string-right-trim ""\\"" (vl-string-translate ""/"" ""\\"" dir))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & "" & vbCrLf
        ' Settings and the DCL file go under the roamable Support folder when that variable is
        ' set. Otherwise they go in the folder holding acad.pat, and as a last resort in the
        ' temporary-file folder.
        ss = ss & "(defun count:getsavepath ( / tmp )" & vbCrLf
        ss = ss & "    (cond      " & vbCrLf
        ss = ss & "        (   (setq tmp (getvar 'roamablerootprefix))" & vbCrLf
        ss = ss & "            (strcat (count:fixdir tmp) ""\\Support"")" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (   (setq tmp (findfile ""acad.pat""))" & vbCrLf
        ss = ss & "            (count:fixdir (vl-filename-directory tmp))" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (   (count:fixdir (vl-filename-directory (vl-filename-mktemp))))" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & "(setq count:savepath (count:getsavepath) ;; Save path for DCL & Config files" & vbCrLf
        ' The DCL and config names include count:version, so a different version string makes a
        ' new pair of files and ignores the old ones.
        ss = ss & "      count:dclfname (strcat count:savepath ""\\CNTL_count_V"" count:version "".dcl"")" & vbCrLf
        ss = ss & "      count:cfgfname (strcat count:savepath ""\\CNTL_count_V"" count:version "".cfg"")" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & "(defun c:TKBLOCK1" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & "    (" & vbCrLf
        ss = ss & "        /" & vbCrLf
        ss = ss & "        *error*" & vbCrLf
        ss = ss & "        all" & vbCrLf
        ss = ss & "        col" & vbCrLf
        ss = ss & "        des dir" & vbCrLf
        ss = ss & "        ed1 ed2 ed3 ed4" & vbCrLf
        ss = ss & "        fil fnm fun" & vbCrLf
        ss = ss & "        hgt" & vbCrLf
        ss = ss & "        idx ins" & vbCrLf
        ss = ss & "        lst" & vbCrLf
        ss = ss & "        ord out" & vbCrLf
        ss = ss & "        row" & vbCrLf
        ss = ss & "        sel srt" & vbCrLf
        ss = ss & "        tab tg1 tg2 tg3 tmp" & vbCrLf
        ss = ss & "        xrf" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & "" & vbCrLf
        ' The handler closes an open file, turns table regeneration back on, and releases the
        ' shell object. It also closes any open undo group, and prints the message unless it
        ' reports a break, cancel or exit.
        ss = ss & "    (defun *error* ( msg )" & vbCrLf
        ss = ss & "        (if (= 'file (type des))" & vbCrLf
        ss = ss & "            (close des)" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (if (and (= 'vla-object (type tab))" & vbCrLf
        ss = ss & "                 (null (vlax-erased-p tab))" & vbCrLf
        ss = ss & "                 (= ""AcDbTable"" (vla-get-objectname tab))" & vbCrLf
        ss = ss & "                 (vlax-write-enabled-p tab)" & vbCrLf
        ss = ss & "                 (vlax-property-available-p tab 'regeneratetablesuppressed t)" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "            (vla-put-regeneratetablesuppressed tab :vlax-false)" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (if (and (= 'vla-object (type count:wshobject))" & vbCrLf
        ss = ss & "                 (not (vlax-object-released-p count:wshobject))" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "            (progn" & vbCrLf
        ss = ss & "                (vlax-release-object count:wshobject)" & vbCrLf
        ss = ss & "                (setq count:wshobject nil)" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (count:endundo (count:acdoc))" & vbCrLf
        ss = ss & "        (if (and msg (not (wcmatch (strcase msg t) ""*break,*cancel*,*exit*"")))" & vbCrLf
        ss = ss & "            (princ (strcat ""\nError: "" msg))" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (princ)" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & "" & vbCrLf
        ' Defaults are written to a new config file when none exists, then read back. readcfg sets
        ' the setting symbols, which are locals of this command, so it changes only this run's
        ' values. Any symbol a short file left unset gets its default.
        ss = ss & "    (if (not (findfile count:cfgfname))" & vbCrLf
        ss = ss & "        (count:writecfg count:cfgfname (mapcar 'cadr count:defaults))" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & "    (count:readcfg count:cfgfname (mapcar 'car count:defaults))" & vbCrLf
        ss = ss & "    (foreach sym count:defaults" & vbCrLf
        ss = ss & "        (if (not (boundp (car sym))) (apply 'set sym))" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ' Table output falls back to a text file when model space does not support AddTable.
        ss = ss & "    (if (and (= ""tab"" out) (not (vlax-method-applicable-p (vla-get-modelspace (count:acdoc)) 'addtable)))" & vbCrLf
        ss = ss & "        (setq out ""txt"")" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & "    " & vbCrLf
        ss = ss & "    (count:startundo (count:acdoc))" & vbCrLf
        ss = ss & "" & vbCrLf
        ' Every block definition with flag 4 is an external reference. Each name is added after a
        ' comma, so xrefs A then B give the list "," "B" "," "A". Dropping the first comma and
        ' joining gives "B,A".
        ss = ss & "    (while (setq tmp (tblnext ""block"" (null tmp)))" & vbCrLf
        ss = ss & "        (if (= 4 (logand 4 (cdr (assoc 70 tmp))))" & vbCrLf
        ss = ss & "            (setq xrf (vl-list* "","" (cdr (assoc 2 tmp)) xrf))" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & "    (if xrf" & vbCrLf
        ' The filter keeps block inserts but excludes inserts of external references, using a NOT
        ' group around the joined name list.
        ss = ss & "        (setq fil  (list '(0 . ""INSERT"") '(-4 . ""<NOT"") (cons 2 (apply 'strcat (cdr xrf))) '(-4 . ""NOT>"")))" & vbCrLf
        ss = ss & "        (setq fil '((0 . ""INSERT"")))" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & "    " & vbCrLf
        ss = ss & "    (cond" & vbCrLf
        ' The clauses run in order. The first one that is true stops the chain, so an empty
        ' drawing or a locked current layer with table output stops before any selection.
        ss = ss & "        (   (null (setq all (ssget ""_X"" fil)))" & vbCrLf
        ss = ss & "            (count:popup" & vbCrLf
        ss = ss & "                ""No Blocks Found"" 64" & vbCrLf
        ss = ss & "                (princ ""No blocks were found in the active drawing."")" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (   (and (= ""tab"" out) (= 4 (logand 4 (cdr (assoc 70 (tblsearch ""layer"" (getvar 'clayer)))))))" & vbCrLf
        ss = ss & "            (count:popup" & vbCrLf
        ss = ss & "                ""Current Layer Locked"" 64" & vbCrLf
        ss = ss & "                (princ ""Please unlock the current layer before using this program."")" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (   (progn" & vbCrLf
        ' NOMUTT hides the standard selection prompt so only the custom one shows. An empty
        ' selection means all inserts. A cancelled selection comes back as an error object, so sel
        ' becomes nil and this clause ends the command.
        ss = ss & "                (setvar 'nomutt 1)" & vbCrLf
        ss = ss & "                (princ ""\nSelect blocks to count <all>: "")" & vbCrLf
        ss = ss & "                (setq sel" & vbCrLf
        ss = ss & "                    (cond" & vbCrLf
        ss = ss & "                        (   (null (setq sel (vl-catch-all-apply 'ssget (list fil))))" & vbCrLf
        ss = ss & "                            all" & vbCrLf
        ss = ss & "                        )" & vbCrLf
        ss = ss & "                        (   (null (vl-catch-all-error-p sel))" & vbCrLf
        ss = ss & "                            sel" & vbCrLf
        ss = ss & "                        )" & vbCrLf
        ss = ss & "                    )" & vbCrLf
        ss = ss & "                )" & vbCrLf
        ss = ss & "                (setvar 'nomutt 0)" & vbCrLf
        ss = ss & "                (null sel)" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ' Command-line output needs nothing more. Table output needs an insertion point, and file
        ' output needs a file name. A cancel at either of those ends the command without output.
        ss = ss & "        (   (or (= ""com"" out)" & vbCrLf
        ss = ss & "                (and (=  ""tab"" out) (setq ins (getpoint ""\nSpecify point for table: "")))" & vbCrLf
        ss = ss & "                (and (/= ""tab"" out)" & vbCrLf
        ss = ss & "                    (setq fnm" & vbCrLf
        ss = ss & "                        (getfiled ""Create Output File""" & vbCrLf
        ss = ss & "                            (cond" & vbCrLf
        ' The file dialog opens in the folder used last, stored in an environment value, when that
        ' folder still exists. Otherwise it opens in the drawing's folder. out doubles as the file
        ' extension.
        ss = ss & "                                (   (and (setq dir (getenv ""CountLsp\\countdir""))" & vbCrLf
        ss = ss & "                                         (vl-file-directory-p (setq dir (count:fixdir dir)))" & vbCrLf
        ss = ss & "                                    )" & vbCrLf
        ss = ss & "                                    (strcat dir ""\\"")" & vbCrLf
        ss = ss & "                                )" & vbCrLf
        ss = ss & "                                (   (getvar 'dwgprefix))" & vbCrLf
        ss = ss & "                            )" & vbCrLf
        ss = ss & "                            out 1" & vbCrLf
        ss = ss & "                        )" & vbCrLf
        ss = ss & "                    )" & vbCrLf
        ss = ss & "                )" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ' Inserts are counted by effective name into an association list of (name . count). Three
        ' inserts of "Door" give ("Door" . 3).
        ss = ss & "            (repeat (setq idx (sslength sel))" & vbCrLf
        ss = ss & "                (setq lst (count:assoc++ (count:effectivename (ssname sel (setq idx (1- idx)))) lst))" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "            (if (= ""blk"" srt)" & vbCrLf
        ' The sort function is built at run time. Sorting by name compares upper-cased names, and
        ' sorting by quantity compares counts, with < or > chosen by the order setting.
        ss = ss & "                (setq fun (eval (list 'lambda '( a b ) (list (if (= ""asc"" ord) '< '>) '(strcase (car a)) '(strcase (car b))))))" & vbCrLf
        ss = ss & "                (setq fun (eval (list 'lambda '( a b ) (list (if (= ""asc"" ord) '< '>) '(cdr a) '(cdr b)))))" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "            (setq lst (vl-sort lst 'fun))" & vbCrLf
        ss = ss & "            (cond" & vbCrLf
        ss = ss & "                (   (= ""com"" out)" & vbCrLf
        ' prinn starts every item on a new line. The header and rows are padded to fixed widths
        ' and the text window opens at the end.
        ss = ss & "                    (defun prinn ( x ) (princ ""\n"") (princ x))" & vbCrLf
        ss = ss & "                    (prinn (count:padbetween """" """" ""="" 60))" & vbCrLf
        ss = ss & "                    (if (= ""1"" tg1)" & vbCrLf
        ss = ss & "                        (progn" & vbCrLf
        ss = ss & "                            (prinn ed1)" & vbCrLf
        ss = ss & "                            (prinn (count:padbetween """" """" ""-"" 60))" & vbCrLf
        ss = ss & "                        )" & vbCrLf
        ss = ss & "                    )" & vbCrLf
        ss = ss & "                    (prinn (count:padbetween ed3 ed4 "" "" 55))" & vbCrLf
        ss = ss & "                    (prinn (count:padbetween """" """" ""-""   60))" & vbCrLf
        ss = ss & "                    (if (= ""1"" tg3)" & vbCrLf
        ss = ss & "                        (foreach itm lst" & vbCrLf
        ss = ss & "                            (prinn (count:padbetween (car itm) (itoa (cdr itm)) ""."" 55))" & vbCrLf
        ss = ss & "                        )" & vbCrLf
        ss = ss & "                        (foreach itm lst (prinn (car itm)))" & vbCrLf
        ss = ss & "                    )" & vbCrLf
        ss = ss & "                    (prinn (count:padbetween """" """" ""="" 60))" & vbCrLf
        ss = ss & "                    (textpage)" & vbCrLf
        ss = ss & "                )" & vbCrLf
        ss = ss & "                (   (= ""tab"" out)" & vbCrLf
        ' Rows become lists of strings, with the count added only when the count column is
        ' switched on, because the table and the file writers only take text.
        ss = ss & "                    (if (= ""1"" tg3)" & vbCrLf
        ss = ss & "                        (setq lst (mapcar '(lambda ( x ) (list (car x) (itoa (cdr x)))) lst))" & vbCrLf
        ss = ss & "                        (setq lst (mapcar '(lambda ( x ) (list (car x))) lst))" & vbCrLf
        ss = ss & "                    )" & vbCrLf
        ' The row height and column width both come from the text height of the data row in the
        ' current table style, so the table scales with that style.
        ss = ss & "                    (setq hgt" & vbCrLf
        ss = ss & "                        (vla-gettextheight" & vbCrLf
        ss = ss & "                            (vla-item" & vbCrLf
        ss = ss & "                                (vla-item (vla-get-dictionaries (count:acdoc)) ""acad_tablestyle"")" & vbCrLf
        ss = ss & "                                (getvar 'ctablestyle)" & vbCrLf
        ss = ss & "                            )" & vbCrLf
        ss = ss & "                            acdatarow" & vbCrLf
        ss = ss & "                        )" & vbCrLf
        ss = ss & "                    )" & vbCrLf
        ss = ss & "                    (setq tab" & vbCrLf
        ss = ss & "                        (vla-addtable" & vbCrLf
        ' The table goes into paper space when CVPORT is 1, and into model space otherwise. It has
        ' one title row, one header row and one row per block. Its column count is 1 plus the
        ' preview and count toggles.
        ss = ss & "                            (vlax-get-property (count:acdoc) (if (= 1 (getvar 'cvport)) 'paperspace 'modelspace))" & vbCrLf
        ss = ss & "                            (vlax-3D-point (trans ins 1 0))" & vbCrLf
        ss = ss & "                            (+ (length lst) 2)" & vbCrLf
        ss = ss & "                            (+ 1 (atoi tg2) (atoi tg3))" & vbCrLf
        ss = ss & "                            (* 2.5 hgt)" & vbCrLf
        ' The column width is the text height times the longest string in any cell. When the title
        ' is on, the title's length divided by the column count is also considered: 52 characters
        ' over 3 columns give 17.
        ss = ss & "                            (* hgt" & vbCrLf
        ss = ss & "                                (max" & vbCrLf
        ss = ss & "                                    (apply 'max" & vbCrLf
        ss = ss & "                                        (mapcar 'strlen" & vbCrLf
        ss = ss & "                                            (append" & vbCrLf
        ss = ss & "                                                (if (= ""1"" tg2) (list ed2))" & vbCrLf
        ss = ss & "                                                (if (= ""1"" tg3) (list ed4))" & vbCrLf
        ss = ss & "                                                (cons ed3 (apply 'append lst))" & vbCrLf
        ss = ss & "                                            )" & vbCrLf
        ss = ss & "                                        )" & vbCrLf
        ss = ss & "                                    )" & vbCrLf
        ss = ss & "                                    (if (= ""1"" tg1) (/ (strlen ed1) (+ 1 (atoi tg2) (atoi tg3))) 0)" & vbCrLf
        ss = ss & "                                )" & vbCrLf
        ss = ss & "                            )" & vbCrLf
        ss = ss & "                        )" & vbCrLf
        ss = ss & "                    )" & vbCrLf
        ss = ss & "                    (if (vlax-property-available-p tab 'regeneratetablesuppressed t)" & vbCrLf
        ss = ss & "                        (vla-put-regeneratetablesuppressed tab :vlax-true)" & vbCrLf
        ss = ss & "                    )" & vbCrLf
        ss = ss & "                    (vla-put-stylename tab (getvar 'ctablestyle))" & vbCrLf
        ss = ss & "                    (setq col 0)" & vbCrLf
        ss = ss & "                    (mapcar" & vbCrLf
        ' Header cells are written only for columns whose toggle is on, with the name column
        ' always on. col moves only when a column is written, so the headers stay next to each
        ' other.
        ss = ss & "                       '(lambda ( a b ) (if (= ""1"" a) (progn (vla-settext tab 1 col b) (setq col (1+ col)))))" & vbCrLf
        ss = ss & "                        (list tg2 ""1"" tg3)" & vbCrLf
        ss = ss & "                        (list ed2 ed3 ed4)" & vbCrLf
        ss = ss & "                    )" & vbCrLf
        ss = ss & "                    (setq row 2)" & vbCrLf
        ss = ss & "                    (foreach itm lst" & vbCrLf
        ' With the preview on, column 0 gets the block symbol and the texts start at column 1.
        ' With it off, col starts at -1 so the first text lands in column 0.
        ss = ss & "                        (if (= ""1"" tg2)" & vbCrLf
        ss = ss & "                            (count:setblocktablerecord tab row (setq col 0) (car itm))" & vbCrLf
        ss = ss & "                            (setq col -1)" & vbCrLf
        ss = ss & "                        )" & vbCrLf
        ss = ss & "                        (foreach txt itm" & vbCrLf
        ss = ss & "                            (vla-settext tab row (setq col (1+ col)) txt)" & vbCrLf
        ss = ss & "                        )" & vbCrLf
        ss = ss & "                        (setq row (1+ row))" & vbCrLf
        ss = ss & "                    )" & vbCrLf
        ' Without a title, row 0 is deleted, and the header and data move up one row.
        ss = ss & "                    (if (= ""1"" tg1)" & vbCrLf
        ss = ss & "                        (vla-settext tab 0 0 ed1)" & vbCrLf
        ss = ss & "                        (vla-deleterows tab 0 1)" & vbCrLf
        ss = ss & "                    )" & vbCrLf
        ss = ss & "                )" & vbCrLf
        ' setenv stores the chosen folder for the next run and returns it. The result is not nil,
        ' so this clause always handles the remaining file outputs.
        ss = ss & "                (   (setenv ""CountLsp\\countdir"" (count:fixdir (vl-filename-directory fnm)))" & vbCrLf
        ss = ss & "                    (if" & vbCrLf
        ss = ss & "                        (" & vbCrLf
        ss = ss & "                            (if (= ""txt"" out)" & vbCrLf
        ss = ss & "                                count:writetxt" & vbCrLf
        ss = ss & "                                count:writecsv" & vbCrLf
        ss = ss & "                            )" & vbCrLf
        ss = ss & "                            (append" & vbCrLf
        ' The written rows are the title when it is on, then a header row, then one row per block
        ' with or without its count.
        ss = ss & "                                (if (= ""1"" tg1)" & vbCrLf
        ss = ss & "                                    (list (list ed1))" & vbCrLf
        ss = ss & "                                )" & vbCrLf
        ss = ss & "                                (if (= ""1"" tg3)" & vbCrLf
        ss = ss & "                                    (cons (list ed3 ed4) (mapcar '(lambda ( x ) (list (car x) (itoa (cdr x)))) lst))" & vbCrLf
        ss = ss & "                                    (cons (list ed3)     (mapcar '(lambda ( x ) (list (car x))) lst))" & vbCrLf
        ss = ss & "                                )" & vbCrLf
        ss = ss & "                            )" & vbCrLf
        ss = ss & "                            fnm" & vbCrLf
        ss = ss & "                        )" & vbCrLf
        ss = ss & "                        (princ (strcat ""\nBlock data written to "" fnm))" & vbCrLf
        ss = ss & "                        (count:popup ""Unable to Create Output File"" 48" & vbCrLf
        ss = ss & "                            (princ" & vbCrLf
        ss = ss & "                                (strcat" & vbCrLf
        ss = ss & "                                    ""The program was unable to create the following file:\n\n""" & vbCrLf
        ss = ss & "                                    fnm" & vbCrLf
        ss = ss & "                                    ""\n\nPlease ensure that you have write-permissions for the above directory.""" & vbCrLf
        ss = ss & "                                )" & vbCrLf
        ss = ss & "                            )" & vbCrLf
        ss = ss & "                        )" & vbCrLf
        ss = ss & "                    )" & vbCrLf
        ss = ss & "                )" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ' Calling the handler with nil runs the same cleanup as an error, without printing a
        ' message.
        ss = ss & "    (*error* nil)" & vbCrLf
        ss = ss & "    (princ)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & "" & vbCrLf
        ' C:countsettings shows the options dialog and saves the chosen values to the config file
        ' only when the dialog ends with OK.
        ss = ss & "(defun c:countsettings" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & "    (" & vbCrLf
        ss = ss & "        /" & vbCrLf
        ss = ss & "        *error*" & vbCrLf
        ss = ss & "        dch des" & vbCrLf
        ss = ss & "        ord out out-fun" & vbCrLf
        ss = ss & "        srt" & vbCrLf
        ss = ss & "        tg1 tg1-fun tg2 tg2-fun tg3 tg3-fun" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & "    (defun *error* ( msg )" & vbCrLf
        ss = ss & "        (if (= 'file (type des))" & vbCrLf
        ss = ss & "            (close des)" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (if (and (= 'int (type dch))" & vbCrLf
        ss = ss & "                 (< 0 dch)" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "            (unload_dialog dch)" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (if (and (= 'vla-object (type count:wshobject))" & vbCrLf
        ss = ss & "                 (not (vlax-object-released-p count:wshobject))" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "            (progn" & vbCrLf
        ss = ss & "                (vlax-release-object count:wshobject)" & vbCrLf
        ss = ss & "                (setq count:wshobject nil)" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (if (and msg (not (wcmatch (strcase msg t) ""*break,*cancel*,*exit*"")))" & vbCrLf
        ss = ss & "            (princ (strcat ""\nError: "" msg))" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (princ)" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & "    (if (not (findfile count:cfgfname))" & vbCrLf
        ss = ss & "        (count:writecfg count:cfgfname (mapcar 'cadr count:defaults))" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & "    (count:readcfg count:cfgfname (mapcar 'car count:defaults))" & vbCrLf
        ss = ss & "    (foreach sym count:defaults" & vbCrLf
        ss = ss & "        (if (not (boundp (car sym))) (apply 'set sym))" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & "    (cond" & vbCrLf
        ' The dialog file is written only if it is missing. Writing, loading and opening it each
        ' have their own message, and the first failure stops the chain.
        ss = ss & "        (   (not (count:writedcl count:dclfname))" & vbCrLf
        ss = ss & "            (count:popup ""DCL file could not be written"" 48" & vbCrLf
        ss = ss & "                (princ" & vbCrLf
        ss = ss & "                    (strcat" & vbCrLf
        ss = ss & "                        ""The DCL file required by this program could not be written to the following location:\n\n""" & vbCrLf
        ss = ss & "                        count:dclfname" & vbCrLf
        ss = ss & "                        ""\n\nPlease ensure that you have write-permissions for the above directory.""" & vbCrLf
        ss = ss & "                    )" & vbCrLf
        ss = ss & "                )" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (   (<= (setq dch (load_dialog count:dclfname)) 0)" & vbCrLf
        ss = ss & "            (count:popup ""DCL file could not be loaded"" 48" & vbCrLf
        ss = ss & "                (princ" & vbCrLf
        ss = ss & "                    (strcat" & vbCrLf
        ss = ss & "                        ""The following DCL file required by this program could not be loaded:\n\n""" & vbCrLf
        ss = ss & "                        count:dclfname" & vbCrLf
        ss = ss & "                        ""\n\nPlease verify the integrity of this file.""" & vbCrLf
        ss = ss & "                    )" & vbCrLf
        ss = ss & "                )" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (   (not (new_dialog ""dia"" dch))" & vbCrLf
        ss = ss & "            (count:popup ""DCL file contains an error"" 48" & vbCrLf
        ss = ss & "                (princ" & vbCrLf
        ss = ss & "                    (strcat" & vbCrLf
        ss = ss & "                        ""The program dialog could not be displayed as the following DCL file file contains an error:\n\n""" & vbCrLf
        ss = ss & "                        count:dclfname" & vbCrLf
        ss = ss & "                        ""\n\nPlease verify the integrity of this file.""" & vbCrLf
        ss = ss & "                    )" & vbCrLf
        ss = ss & "                )" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (   t" & vbCrLf
        ss = ss & "            (set_tile ""dcl""" & vbCrLf
        ss = ss & "                (strcat" & vbCrLf
        ss = ss & "                    ""Count.lsp Version """ & vbCrLf
        ss = ss & "                    (vl-string-translate ""-"" ""."" count:version)" & vbCrLf
        ss = ss & "                    "" \\U+00A9 Sam Rowe """ & vbCrLf
        ss = ss & "                    (menucmd ""m=$(edtime,0,yyyy)"")" & vbCrLf
        ss = ss & "                )" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ' The Table option is greyed out and replaced by text output when model space cannot add
        ' tables.
        ss = ss & "            (if (and (= ""tab"" out) (not (vlax-method-applicable-p (vla-get-modelspace (count:acdoc)) 'addtable)))" & vbCrLf
        ss = ss & "                (progn" & vbCrLf
        ss = ss & "                    (mode_tile ""tab"" 1)" & vbCrLf
        ss = ss & "                    (setq out ""txt"")" & vbCrLf
        ss = ss & "                )" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ' Each toggle handler is defined and then called at once with the value returned by
        ' set_tile. This sets the matching edit box state when the dialog opens. A value of "1"
        ' gives mode 0 (enabled), and "0" gives mode 1 (disabled).
        ss = ss & "            (   (setq tg1-fun (lambda ( val ) (mode_tile ""ed1"" (- 1 (atoi (setq tg1 val)))))) (set_tile ""tg1"" tg1))" & vbCrLf
        ss = ss & "            (action_tile ""tg1"" ""(tg1-fun $value)"")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & "            (   (setq tg2-fun (lambda ( val ) (mode_tile ""ed2"" (- 1 (atoi (setq tg2 val)))))) (set_tile ""tg2"" tg2))" & vbCrLf
        ss = ss & "            (action_tile ""tg2"" ""(tg2-fun $value)"")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & "            (   (setq tg3-fun (lambda ( val ) (mode_tile ""ed4"" (- 1 (atoi (setq tg3 val)))))) (set_tile ""tg3"" tg3))" & vbCrLf
        ss = ss & "            (action_tile ""tg3"" ""(tg3-fun $value)"")" & vbCrLf
        ss = ss & "" & vbCrLf
        ' Each edit box is filled from the symbol with the same name and writes its new text back
        ' into that symbol when changed.
        ss = ss & "            (foreach key '(""ed1"" ""ed2"" ""ed3"" ""ed4"")" & vbCrLf
        ss = ss & "                (set_tile key (eval (read key)))" & vbCrLf
        ss = ss & "                (action_tile key (strcat ""(setq "" key "" $value)""))" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "            (set_tile out ""1"")" & vbCrLf
        ' Choosing Table enables the preview toggle and, when the preview is on, its heading box.
        ' Any other output disables both. The handler is applied at once to the stored output
        ' value.
        ss = ss & "            (   (setq out-fun" & vbCrLf
        ss = ss & "                    (lambda ( val )" & vbCrLf
        ss = ss & "                        (if (= ""tab"" (setq out val))" & vbCrLf
        ss = ss & "                            (progn" & vbCrLf
        ss = ss & "                                (mode_tile ""tg2"" 0)" & vbCrLf
        ss = ss & "                                (mode_tile ""ed2"" (- 1 (atoi tg2)))" & vbCrLf
        ss = ss & "                            )" & vbCrLf
        ss = ss & "                            (progn" & vbCrLf
        ss = ss & "                                (mode_tile ""tg2"" 1)" & vbCrLf
        ss = ss & "                                (mode_tile ""ed2"" 1)" & vbCrLf
        ss = ss & "                            )" & vbCrLf
        ss = ss & "                        )" & vbCrLf
        ss = ss & "                    )" & vbCrLf
        ss = ss & "                )" & vbCrLf
        ss = ss & "                out" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "            (foreach key '(""tab"" ""txt"" ""csv"" ""com"")" & vbCrLf
        ss = ss & "                (action_tile key ""(out-fun $key)"")" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "            (set_tile srt ""1"")" & vbCrLf
        ss = ss & "            (foreach key '(""blk"" ""qty"")" & vbCrLf
        ss = ss & "                (action_tile key ""(setq srt $key)"")" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "            (set_tile ord ""1"")" & vbCrLf
        ss = ss & "            (foreach key '(""asc"" ""des"")" & vbCrLf
        ss = ss & "                (action_tile key ""(setq ord $key)"")" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ' start_dialog returns 1 for OK. The config file is then rewritten with each setting's
        ' current value, in the order of count:defaults.
        ss = ss & "            (if (= 1 (start_dialog))" & vbCrLf
        ss = ss & "                (count:writecfg count:cfgfname (mapcar 'eval (mapcar 'car count:defaults)))" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & "    (*error* nil)" & vbCrLf
        ss = ss & "    (princ)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & "                " & vbCrLf
        ' count:popup shows a message box through the Windows Script Host shell. It returns the
        ' button result, or nil when the call fails.
        ss = ss & "(defun count:popup ( ttl flg msg / err )" & vbCrLf
        ss = ss & "    (setq err (vl-catch-all-apply 'vlax-invoke-method (list (count:wsh) 'popup msg 0 ttl flg)))" & vbCrLf
        ss = ss & "    (if (null (vl-catch-all-error-p err))" & vbCrLf
        ss = ss & "        err" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & " " & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & " " & vbCrLf
        ' The shell object is created once and cached in a global. The error handlers release it
        ' and clear the global.
        ss = ss & "(defun count:wsh nil" & vbCrLf
        ss = ss & "    (cond (count:wshobject) ((setq count:wshobject (vlax-create-object ""wscript.shell""))))" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & "" & vbCrLf
        ' Integers are written with itoa. Reals are written with 15 decimals, with DIMZIN set to 8
        ' for that call so trailing zeros are dropped. Strings are written in quotes, so reading
        ' the line back with read gives the same value: tab is stored as "tab".
        ss = ss & "(defun count:tostring ( arg / dim )" & vbCrLf
        ss = ss & "    (cond" & vbCrLf
        ss = ss & "        (   (= 'int (type arg))" & vbCrLf
        ss = ss & "            (itoa arg)" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (   (= 'real (type arg))" & vbCrLf
        ss = ss & "            (setq dim (getvar 'dimzin))" & vbCrLf
        ss = ss & "            (setvar 'dimzin 8)" & vbCrLf
        ss = ss & "            (setq arg (rtos arg 2 15))" & vbCrLf
        ss = ss & "            (setvar 'dimzin dim)" & vbCrLf
        ss = ss & "            arg" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (   (vl-prin1-to-string arg))" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & " " & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & " " & vbCrLf
        ss = ss & "(defun count:writecfg ( cfg lst / des )" & vbCrLf
        ss = ss & "    (if (setq des (open cfg ""w""))" & vbCrLf
        ss = ss & "        (progn" & vbCrLf
        ss = ss & "            (foreach itm lst (write-line (count:tostring itm) des))" & vbCrLf
        ss = ss & "            (setq des (close des))" & vbCrLf
        ss = ss & "            t" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & "" & vbCrLf
        ' Lines are read in the same order as the symbols, and each line is read back as a value.
        ' A shorter file leaves the remaining symbols untouched.
        ss = ss & "(defun count:readcfg ( cfg lst / des itm )" & vbCrLf
        ss = ss & "    (if" & vbCrLf
        ss = ss & "        (and" & vbCrLf
        ss = ss & "            (setq cfg (findfile cfg))" & vbCrLf
        ss = ss & "            (setq des (open cfg ""r""))" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (progn" & vbCrLf
        ss = ss & "            (foreach sym lst" & vbCrLf
        ss = ss & "                (if (setq itm (read-line des))" & vbCrLf
        ss = ss & "                    (set  sym (read itm))" & vbCrLf
        ss = ss & "                )" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "            (setq des (close des))" & vbCrLf
        ss = ss & "            t" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & "" & vbCrLf
        ' count:writedcl returns the path at once when the file exists. Otherwise it writes the
        ' dialog definition line by line and waits until the file can be found.
        ss = ss & "(defun count:writedcl ( dcl / des )" & vbCrLf
        ss = ss & "    (cond" & vbCrLf
        ss = ss & "        (   (findfile dcl))" & vbCrLf
        ss = ss & "        (   (setq des (open dcl ""w""))" & vbCrLf
        ss = ss & "            (foreach itm" & vbCrLf
        ss = ss & "               '(" & vbCrLf
        ss = ss & "                    ""//--------------------=={ Count Dialog Definition }==-------------------//""" & vbCrLf
        ss = ss & "                    ""//                                                                      //""" & vbCrLf
        ss = ss & "                    ""//  Dialog definition file for use in conjunction with Count.lsp        //""" & vbCrLf
        ss = ss & "                    ""//----------------------------------------------------------------------//""" & vbCrLf
        ss = ss & "                    ""//  Author:  Sam Rowe, Copyright © 2014  -  www.lisp-tools.example      //""" & vbCrLf
        ss = ss & "                    ""//----------------------------------------------------------------------//""" & vbCrLf
        ss = ss & "                    """"" & vbCrLf
        ss = ss & "                    ""b15 : edit_box""" & vbCrLf
        ss = ss & "                    ""{""" & vbCrLf
        ss = ss & "                    ""    edit_width = 16;""" & vbCrLf
        ss = ss & "                    ""    edit_limit = 1024;""" & vbCrLf
        ss = ss & "                    ""    fixed_width = true;""" & vbCrLf
        ss = ss & "                    ""    alignment = centered;""" & vbCrLf
        ss = ss & "                    ""    horizontal_margin = none;""" & vbCrLf
        ss = ss & "                    ""    vertical_margin = none;""" & vbCrLf
        ss = ss & "                    ""}""" & vbCrLf
        ss = ss & "                    ""b30 : edit_box""" & vbCrLf
        ss = ss & "                    ""{""" & vbCrLf
        ss = ss & "                    ""    edit_width = 52;""" & vbCrLf
        ss = ss & "                    ""    edit_limit = 1024;""" & vbCrLf
        ss = ss & "                    ""    fixed_width = true;""" & vbCrLf
        ss = ss & "                    ""    alignment = centered;""" & vbCrLf
        ss = ss & "                    ""    horizontal_margin = none;""" & vbCrLf
        ss = ss & "                    ""    vertical_margin = none;""" & vbCrLf
        ss = ss & "                    ""}""" & vbCrLf
        ss = ss & "                    ""tog : toggle""" & vbCrLf
        ss = ss & "                    ""{""" & vbCrLf
        ss = ss & "                    ""    vertical_margin = none;""" & vbCrLf
        ss = ss & "                    ""    horizontal_margin = 0.2;""" & vbCrLf
        ss = ss & "                    ""}""" & vbCrLf
        ss = ss & "                    ""rwo : row""" & vbCrLf
        ss = ss & "                    ""{""" & vbCrLf
        ss = ss & "                    ""    fixed_width = true;""" & vbCrLf
        ss = ss & "                    ""    alignment = centered;""" & vbCrLf
        ss = ss & "                    ""}""" & vbCrLf
        ss = ss & "                    ""rrw : radio_row""" & vbCrLf
        ss = ss & "                    ""{""" & vbCrLf
        ss = ss & "                    ""    fixed_width = true;""" & vbCrLf
        ss = ss & "                    ""    alignment = centered;""" & vbCrLf
        ss = ss & "                    ""}""" & vbCrLf
        ss = ss & "                    ""dia : dialog""" & vbCrLf
        ss = ss & "                    ""{""" & vbCrLf
        ss = ss & "                    ""    key = \""dcl\"";""" & vbCrLf
        ss = ss & "                    ""    spacer_1;""" & vbCrLf
        ss = ss & "                    ""    : boxed_column""" & vbCrLf
        ss = ss & "                    ""    {""" & vbCrLf
        ss = ss & "                    ""        label = \""Output\"";""" & vbCrLf
        ss = ss & "                    ""        : rrw""" & vbCrLf
        ss = ss & "                    ""        {""" & vbCrLf
        ss = ss & "                    ""            : radio_button { key = \""tab\""; label = \""Table\""; }""" & vbCrLf
        ss = ss & "                    ""            : radio_button { key = \""txt\""; label = \""Text File\""; }""" & vbCrLf
        ss = ss & "                    ""            : radio_button { key = \""csv\""; label = \""CSV File\""; }""" & vbCrLf
        ss = ss & "                    ""            : radio_button { key = \""com\""; label = \""Command line\""; }""" & vbCrLf
        ss = ss & "                    ""        }""" & vbCrLf
        ss = ss & "                    ""        spacer;""" & vbCrLf
        ss = ss & "                    ""    }""" & vbCrLf
        ss = ss & "                    ""    : boxed_column""" & vbCrLf
        ss = ss & "                    ""    {""" & vbCrLf
        ss = ss & "                    ""        label = \""Headings\"";""" & vbCrLf
        ss = ss & "                    ""        spacer_1;""" & vbCrLf
        ss = ss & "                    ""        : rwo""" & vbCrLf
        ss = ss & "                    ""        {""" & vbCrLf
        ss = ss & "                    ""            : tog { key = \""tg1\""; }""" & vbCrLf
        ss = ss & "                    ""            : b30 { key = \""ed1\""; }""" & vbCrLf
        ss = ss & "                    ""            : spacer""" & vbCrLf
        ss = ss & "                    ""            {""" & vbCrLf
        ss = ss & "                    ""                fixed_width = true;""" & vbCrLf
        ss = ss & "                    ""                vertical_margin = none;""" & vbCrLf
        ss = ss & "                    ""                width = 2.5;""" & vbCrLf
        ss = ss & "                    ""            }""" & vbCrLf
        ss = ss & "                    ""        }""" & vbCrLf
        ss = ss & "                    ""        : rwo""" & vbCrLf
        ss = ss & "                    ""        {""" & vbCrLf
        ss = ss & "                    ""            spacer;""" & vbCrLf
        ss = ss & "                    ""            : tog { key = \""tg2\""; }""" & vbCrLf
        ss = ss & "                    ""            : b15 { key = \""ed2\""; }""" & vbCrLf
        ss = ss & "                    ""            : b15 { key = \""ed3\""; }""" & vbCrLf
        ss = ss & "                    ""            : b15 { key = \""ed4\""; }""" & vbCrLf
        ss = ss & "                    ""            : tog { key = \""tg3\""; }""" & vbCrLf
        ss = ss & "                    ""            spacer;""" & vbCrLf
        ss = ss & "                    ""        }""" & vbCrLf
        ss = ss & "                    ""        spacer_1;""" & vbCrLf
        ss = ss & "                    ""    }""" & vbCrLf
        ss = ss & "                    ""    : row""" & vbCrLf
        ss = ss & "                    ""    {""" & vbCrLf
        ss = ss & "                    ""        : boxed_column""" & vbCrLf
        ss = ss & "                    ""        {""" & vbCrLf
        ss = ss & "                    ""            label = \""Sort By\"";""" & vbCrLf
        ss = ss & "                    ""            : rrw""" & vbCrLf
        ss = ss & "                    ""            {""" & vbCrLf
        ss = ss & "                    ""                : radio_button { key = \""blk\""; label = \""Block Name\""; }""" & vbCrLf
        ss = ss & "                    ""                : radio_button { key = \""qty\""; label = \""Quantity\""; }""" & vbCrLf
        ss = ss & "                    ""            }""" & vbCrLf
        ss = ss & "                    ""            spacer;""" & vbCrLf
        ss = ss & "                    ""        }""" & vbCrLf
        ss = ss & "                    ""        : boxed_column""" & vbCrLf
        ss = ss & "                    ""        {""" & vbCrLf
        ss = ss & "                    ""            label = \""Sort Order\"";""" & vbCrLf
        ss = ss & "                    ""            : rrw""" & vbCrLf
        ss = ss & "                    ""            {""" & vbCrLf
        ss = ss & "                    ""                : radio_button { key = \""asc\""; label = \""Ascending\""; }""" & vbCrLf
        ss = ss & "                    ""                : radio_button { key = \""des\""; label = \""Descending\""; }""" & vbCrLf
        ss = ss & "                    ""            }""" & vbCrLf
        ss = ss & "                    ""            spacer;""" & vbCrLf
        ss = ss & "                    ""        }""" & vbCrLf
        ss = ss & "                    ""    }""" & vbCrLf
        ss = ss & "                    ""    spacer_1; ok_cancel;""" & vbCrLf
        ss = ss & "                    ""}""" & vbCrLf
        ss = ss & "                    """"" & vbCrLf
        ss = ss & "                    ""//----------------------------------------------------------------------//""" & vbCrLf
        ss = ss & "                    ""//                             End of File                              //""" & vbCrLf
        ss = ss & "                    ""//----------------------------------------------------------------------//""" & vbCrLf
        ss = ss & "                )" & vbCrLf
        ss = ss & "                (write-line itm des)" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "            (setq des (close des))" & vbCrLf
        ss = ss & "            (while (not (findfile dcl))) ;; for slow HDDs" & vbCrLf
        ss = ss & "            dcl" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & " " & vbCrLf
        ss = ss & "(defun count:writecsv ( lst csv / des sep )" & vbCrLf
        ss = ss & "    (if (setq des (open csv ""w""))" & vbCrLf
        ss = ss & "        (progn" & vbCrLf
        ' The field separator is the Windows list separator from the user's regional settings,
        ' with a comma when none is set.
        ss = ss & "            (setq sep (cond ((vl-registry-read ""HKEY_CURRENT_USER\\Control Panel\\International"" ""sList"")) ("","")))" & vbCrLf
        ss = ss & "            (foreach row lst (write-line (count:lst->csv row sep) des))" & vbCrLf
        ss = ss & "            (close des)" & vbCrLf
        ss = ss & "            t" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & " " & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & " " & vbCrLf
        ' count:lst->csv joins the cells of a row with the separator, quoting each cell when
        ' needed, by recursing over the rest of the list.
        ss = ss & "(defun count:lst->csv ( lst sep )" & vbCrLf
        ss = ss & "    (if (cdr lst)" & vbCrLf
        ss = ss & "        (strcat (count:csv-addquotes (car lst) sep) sep (count:lst->csv (cdr lst) sep))" & vbCrLf
        ss = ss & "        (count:csv-addquotes (car lst) sep)" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & " " & vbCrLf
        ss = ss & "(defun count:csv-addquotes ( str sep / pos )" & vbCrLf
        ss = ss & "    (cond" & vbCrLf
        ' A cell is quoted when it contains the separator or a double quote. The backquote escapes
        ' the separator inside the wcmatch pattern, and embedded quotes are doubled as in csvcell.
        ss = ss & "        (   (wcmatch str (strcat ""*[`"" sep ""\""]*""))" & vbCrLf
        ss = ss & "            (setq pos 0)    " & vbCrLf
        ss = ss & "            (while (setq pos (vl-string-position 34 str pos))" & vbCrLf
        ss = ss & "                (setq str (vl-string-subst ""\""\"""" ""\"""" str pos)" & vbCrLf
        ss = ss & "                      pos (+ pos 2)" & vbCrLf
        ss = ss & "                )" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "            (strcat ""\"""" str ""\"""")" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (   str   )" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & " " & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & " " & vbCrLf
        ' Text-file output writes one line per row, with cells separated by tab characters and no
        ' quoting.
        ss = ss & "(defun count:writetxt ( lst txt / des )" & vbCrLf
        ss = ss & "    (if (setq des (open txt ""w""))" & vbCrLf
        ss = ss & "        (progn" & vbCrLf
        ss = ss & "            (foreach itm lst (write-line (count:lst->str itm ""\t"") des))" & vbCrLf
        ss = ss & "            (close des)" & vbCrLf
        ss = ss & "            t" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & " " & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & " " & vbCrLf
        ss = ss & "(defun count:lst->str ( lst del )" & vbCrLf
        ss = ss & "    (if (cdr lst)" & vbCrLf
        ss = ss & "        (strcat (car lst) del (count:lst->str (cdr lst) del))" & vbCrLf
        ss = ss & "        (car lst)" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & "" & vbCrLf
        ' count:padbetween puts s1 on the left, s2 on the right, and fills the gap with ch to
        ' reach ln characters. "Door", "3", "." and 10 give "Door.....3".
        ss = ss & "(defun count:padbetween ( s1 s2 ch ln )" & vbCrLf
        ss = ss & "    (" & vbCrLf
        ss = ss & "        (lambda ( a b c )" & vbCrLf
        ss = ss & "            (repeat (- ln (length b) (length c)) (setq c (cons a c)))" & vbCrLf
        ss = ss & "            (vl-list->string (append b c))" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "        (ascii ch)" & vbCrLf
        ss = ss & "        (vl-string->list s1)" & vbCrLf
        ss = ss & "        (vl-string->list s2)" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & "" & vbCrLf
        ' On its first call this function redefines itself to call the 32-bit block-record method
        ' when the table supports it, and the plain method otherwise. It then calls the new
        ' definition, so the test runs only once per session.
        ss = ss & "(defun count:setblocktablerecord ( obj row col blk )" & vbCrLf
        ss = ss & "    (eval" & vbCrLf
        ss = ss & "        (list 'defun 'count:setblocktablerecord '( obj row col blk )" & vbCrLf
        ss = ss & "            (cons" & vbCrLf
        ss = ss & "                (if (vlax-method-applicable-p obj 'setblocktablerecordid32)" & vbCrLf
        ss = ss & "                    'vla-setblocktablerecordid32" & vbCrLf
        ss = ss & "                    'vla-setblocktablerecordid" & vbCrLf
        ss = ss & "                )" & vbCrLf
        ss = ss & "                (list" & vbCrLf
        ss = ss & "                    'obj 'row 'col" & vbCrLf
        ss = ss & "                    (list 'count:objectid (list 'vla-item (vla-get-blocks (count:acdoc)) 'blk))" & vbCrLf
        ss = ss & "                    ':vlax-true" & vbCrLf
        ss = ss & "                )" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & "    (count:setblocktablerecord obj row col blk)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & "" & vbCrLf
        ' count:objectid also redefines itself on first use. It uses the plain object id when the
        ' processor architecture is not 64-bit, the 32-bit id function when that exists, and
        ' otherwise the id string from the document's Utility object.
        ss = ss & "(defun count:objectid ( obj )" & vbCrLf
        ss = ss & "    (eval" & vbCrLf
        ss = ss & "        (list 'defun 'count:objectid '( obj )" & vbCrLf
        ss = ss & "            (cond" & vbCrLf
        ss = ss & "                (   (not (wcmatch (getenv ""PROCESSOR_ARCHITECTURE"") ""*64*""))" & vbCrLf
        ss = ss & "                   '(vla-get-objectid obj)" & vbCrLf
        ss = ss & "                )" & vbCrLf
        ss = ss & "                (   (= 'subr (type vla-get-objectid32))" & vbCrLf
        ss = ss & "                   '(vla-get-objectid32 obj)" & vbCrLf
        ss = ss & "                )" & vbCrLf
        ss = ss & "                (   (list 'vla-getobjectidstring (vla-get-utility (count:acdoc)) 'obj ':vlax-false))" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & "    (count:objectid obj)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & "" & vbCrLf
        ' count:assoc++ adds 1 to the count stored under key, or adds the key with count 1. The
        ' new entry goes at the front of the list.
        ss = ss & "(defun count:assoc++ ( key lst / itm )" & vbCrLf
        ss = ss & "    (if (setq itm (assoc key lst))" & vbCrLf
        ss = ss & "        (subst (cons key (1+ (cdr itm))) itm lst)" & vbCrLf
        ss = ss & "        (cons  (cons key 1) lst)" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & "" & vbCrLf
        ' Names starting with * are anonymous blocks, such as those of dynamic blocks. For these,
        ' the xdata of the owning block record leads through a stored handle to the original
        ' block, whose name is returned. Other names are returned unchanged.
        ss = ss & "(defun count:effectivename ( ent / blk rep )" & vbCrLf
        ss = ss & "    (if (wcmatch (setq blk (cdr (assoc 2 (entget ent)))) ""`**"")" & vbCrLf
        ss = ss & "        (if" & vbCrLf
        ss = ss & "            (and" & vbCrLf
        ss = ss & "                (setq rep" & vbCrLf
        ss = ss & "                    (cdadr" & vbCrLf
        ss = ss & "                        (assoc -3" & vbCrLf
        ss = ss & "                            (entget" & vbCrLf
        ss = ss & "                                (cdr" & vbCrLf
        ss = ss & "                                    (assoc 330" & vbCrLf
        ss = ss & "                                        (entget" & vbCrLf
        ss = ss & "                                            (tblobjname ""block"" blk)" & vbCrLf
        ss = ss & "                                        )" & vbCrLf
        ss = ss & "                                    )" & vbCrLf
        ss = ss & "                                )" & vbCrLf
        ss = ss & "                               '(""AcDbBlockRepBTag"")" & vbCrLf
        ss = ss & "                            )" & vbCrLf
        ss = ss & "                        )" & vbCrLf
        ss = ss & "                    )" & vbCrLf
        ss = ss & "                )" & vbCrLf
        ss = ss & "                (setq rep (handent (cdr (assoc 1005 rep))))" & vbCrLf
        ss = ss & "            )" & vbCrLf
        ss = ss & "            (setq blk (cdr (assoc 2 (entget rep))))" & vbCrLf
        ss = ss & "        )" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & "    blk" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & "" & vbCrLf
        ' count:startundo first closes any undo group left open, then opens a new one, so groups
        ' never nest.
        ss = ss & "(defun count:startundo ( doc )" & vbCrLf
        ss = ss & "    (count:endundo doc)" & vbCrLf
        ss = ss & "    (vla-startundomark doc)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & "" & vbCrLf
        ' count:endundo keeps ending undo marks while bit 8 of UNDOCTL shows a group is still
        ' open.
        ss = ss & "(defun count:endundo ( doc )" & vbCrLf
        ss = ss & "    (while (= 8 (logand 8 (getvar 'undoctl)))" & vbCrLf
        ss = ss & "        (vla-endundomark doc)" & vbCrLf
        ss = ss & "    )" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "" & vbCrLf
        ss = ss & ";;----------------------------------------------------------------------;;" & vbCrLf
        ss = ss & "" & vbCrLf
        ' The active document object is found once, and the function is then redefined to return
        ' that stored object directly.
        ss = ss & "(defun count:acdoc nil" & vbCrLf
        ss = ss & "    (eval (list 'defun 'count:acdoc 'nil (vla-get-activedocument (vlax-get-acad-object))))" & vbCrLf
        ss = ss & "    (count:acdoc)" & vbCrLf
        ss = ss & ")" & vbCrLf
        ss = ss & "(princ)" & vbCrLf
        Dim ghi As String = "sxCAD - Pham Quoc Norlazo - cadtools.example"
        ss = ss & "(grtext -1 """ & ghi & """)"

        Dim sWriter As New System.IO.StreamWriter(path, False)
        sWriter.Write(ss)
        sWriter.Close()
        'Gởi lệnh mới tạo xuống
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("(Load """ & path & """) _TKBLOCK1 ", True, False, False)
    End Sub
End Class
