' Brings blocks from separate DWG files into a target drawing and places them in model space with
' attribute text, scale, rotation and dynamic property values. DwgDatabase holds the target
' Database, which it opens from a file, takes from an open Document or receives directly, and does
' all transaction work: checking for a definition, importing a file as a block, creating the
' reference and fetching entities. BlockInsertHelper collects the settings for one insertion and
' finds the block's DWG file in a list of support folders. It calls DwgDatabase in order: check,
' import only when needed or forced, then insert. It keeps the new reference id so its extents can
' be measured later from the exploded visible, non-text pieces.
Imports System.Collections.Generic
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.EditorInput


''' <summary>
''' Each constructor sets m_dwgDatabase. Only the file and Document constructors set m_dwgFileName.
''' m_isReadonly starts True, and the Database constructor and the single-path constructor leave it
''' that way.
''' </summary>
Public Class DwgDatabase
    'Declaration
    Protected m_dwgDatabase As Database = Nothing
    Protected m_dwgFileName As String = ""
    Protected m_dwgDocument As Document = Nothing
    Private m_isReadonly As Boolean = True
    Private m_hasObjectClass As Boolean = False

    '
    'Constructor
    '
    Public Sub New(ByVal db As Database)
        m_dwgDatabase = db
    End Sub

    '
    'Constructor
    '
    Public Sub New(ByVal dwgFileName As String)
        m_dwgFileName = dwgFileName
        '
        'Open the DWG file
        '
        Dim db As Database = New Database(False, True)
        db.ReadDwgFile(m_dwgFileName, IO.FileShare.Read, True, Nothing)
        m_dwgDatabase = db
    End Sub

    '
    'Constructor
    '
    Public Sub New(ByVal dwgFileName As String, ByVal openMode As FileShare)
        m_dwgFileName = dwgFileName
        '
        'Open the DWG file
        '
        Dim db As Database = New Database(False, True)
        db.ReadDwgFile(m_dwgFileName, openMode, True, Nothing)
        m_dwgDatabase = db

        ' Only FileShare.Read counts as read-only; any other share mode, such as ReadWrite, marks
        ' the wrapper writable.
        If openMode = FileShare.Read Then
            m_isReadonly = True
        Else
            m_isReadonly = False
        End If
    End Sub

    '
    'Constructor
    '
    Public Sub New(ByVal currDocument As Document)
        m_dwgFileName = currDocument.Name
        m_dwgDocument = currDocument
        m_dwgDatabase = m_dwgDocument.Database
        m_isReadonly = m_dwgDocument.IsReadOnly
    End Sub

    '
    'Check block defination exists or not
    '
    Public Function IsBlockDefinationExists(ByVal strBlockName As String) As Boolean
        Dim hasBlock As Boolean = False
        ' The transaction only reads, so it ends at End Using without a commit.
        Using myTrans As Transaction = m_dwgDatabase.TransactionManager.StartTransaction
            Dim blkTbl As BlockTable = myTrans.GetObject(m_dwgDatabase.BlockTableId, OpenMode.ForRead)
            Dim modSpace As BlockTableRecord = myTrans.GetObject(blkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            hasBlock = blkTbl.Has(strBlockName)
            If hasBlock Then
                ' A name whose record is erased counts as absent, so BlockInsertHelper will import
                ' the block again.
                If blkTbl(strBlockName).IsErased Then hasBlock = False
            End If
        End Using
        Return hasBlock
    End Function

    '
    'Import Block From DWG File to Model Space
    '
    Public Function ImportBlock(ByVal strBlockFileName As String, ByRef blockName As String) As Boolean
        Dim ReturnValue As Boolean = True
        blockName = ""
        Dim blockId As ObjectId = ObjectId.Null
        Try
            ' The block name comes from the file name, lowercased with ".dwg" removed. For
            ' example, "C:\Lib\Door.DWG" gives "door". It goes back through ByRef before any file
            ' work, so the caller receives it even when the import fails.
            blockName = Path.GetFileName(strBlockFileName.ToLower)
            blockName = blockName.Replace(".dwg", "")

            ' Database.Insert copies the source drawing into a block definition named blockName in
            ' the target. The False argument means the source need not be preserved, which fits
            ' because it is disposed when this Using ends.
            Using data2Source As Database = New Database(False, False)
                data2Source.ReadDwgFile(strBlockFileName, IO.FileShare.Read, True, Nothing)
                Using myTrans As Transaction = m_dwgDatabase.TransactionManager.StartTransaction
                    blockId = m_dwgDatabase.Insert(blockName, data2Source, False)
                    myTrans.Commit()
                End Using
            End Using
        Catch ex As System.Exception
            ' Any exception becomes False, including an unreadable or missing file and the empty
            ' path ResolvePath returns when nothing is found.
            ReturnValue = False
        End Try
        Return ReturnValue
    End Function

    '
    'Insert Block to Model Space
    '
    Public Function InsertBlock(ByVal blockName As String, ByVal insPoint As Point3d, ByVal blkScale As Double, ByVal rotAng As Double, _
                        ByVal attributeValues As Dictionary(Of String, String), _
                        ByVal dynamicParameterValues As Dictionary(Of String, Integer)) As ObjectId
        ' The result is the new reference's id, or Null when the name has no definition or any
        ' step throws. A throw leaves the transaction uncommitted, so nothing is kept.
        Dim returnValue As ObjectId = ObjectId.Null
        Dim blockDefId As ObjectId = ObjectId.Null
        Try

            Using myTrans As Transaction = m_dwgDatabase.TransactionManager.StartTransaction
                Dim blkTbl As BlockTable = myTrans.GetObject(m_dwgDatabase.BlockTableId, OpenMode.ForWrite)
                Dim modSpace As BlockTableRecord = myTrans.GetObject(blkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                If blkTbl.Has(blockName) Then
                    blockDefId = blkTbl.Item(blockName)
                Else
                    ' Returning here disposes the transaction without a commit; nothing has been
                    ' changed yet.
                    Return returnValue
                End If

                '
                'Insert Block
                '
                Dim blkRef As BlockReference = New BlockReference(insPoint, blockDefId)

                'Append block to model space table
                returnValue = modSpace.AppendEntity(blkRef)
                ' The reference is appended and registered before its attributes and dynamic
                ' properties are touched below.
                myTrans.AddNewlyCreatedDBObject(blkRef, True)

                '
                'Dynamic parameters
                '
                Dim notchDepth As Integer = 0
                ' This first pass only reads the requested index of each matching property into
                ' notchDepth; if several match, the last one visited wins. For example, {"Depth":
                ' 2} gives notchDepth 2. A Nothing dictionary throws here and the whole insert
                ' yields Null.
                For Each propDst As DynamicBlockReferenceProperty In blkRef.DynamicBlockReferencePropertyCollection
                    If dynamicParameterValues.ContainsKey(propDst.PropertyName) Then
                        notchDepth = dynamicParameterValues(propDst.PropertyName)
                    End If
                Next


                '
                'Add Block Attributes
                '
                Dim listOfAttrRef As List(Of AttributeReference) = New List(Of AttributeReference)
                ' Each non-constant AttributeDefinition in the definition becomes one
                ' AttributeReference. Constant attributes are skipped because their text stays in
                ' the definition.
                Dim blkDef As BlockTableRecord = myTrans.GetObject(blockDefId, OpenMode.ForRead)
                For Each objId As ObjectId In blkDef
                    Dim current As Entity = myTrans.GetObject(objId, OpenMode.ForRead, False)
                    If TypeOf current Is AttributeDefinition Then
                        Dim attrdef As AttributeDefinition = CType(current, AttributeDefinition)
                        '
                        'No need for constant attributes
                        '
                        If attrdef.Constant Then
                            Continue For 'Skip constant attributes
                        End If

                        'Add the block attributes
                        Dim attrRef As AttributeReference = New AttributeReference
                        attrRef.SetDatabaseDefaults(m_dwgDatabase)

                        ' The attribute is placed with the reference's transform as it is now,
                        ' before scaling and rotation. The later TransformBy calls on the
                        ' reference carry the appended attributes along.
                        attrRef.SetAttributeFromBlock(attrdef, blkRef.BlockTransform)

                        ' Only attributes defined as invisible can be switched on; visible ones
                        ' stay as they are.
                        If Not attrRef.Visible Then
                            '
                            'Handle
                            'NOTCH depth0
                            'NOTCH depth1 and so on
                            'ADDFAB2
                            '
                            If attrRef.Tag.StartsWith("NOTCH") Then
                                ' The text after "NOTCH" is read as a depth. With notchDepth 3,
                                ' "NOTCH2" is shown because 2 <= 3; with notchDepth 1 it stays
                                ' hidden. "NOTCH0" is shown even when nothing matched and
                                ' notchDepth stays 0. A non-numeric or empty suffix throws in
                                ' Convert, and the empty Catch leaves the attribute hidden.
                                Dim dpth As String = attrRef.Tag.Substring(5)
                                Dim depth As Integer = 0
                                Try
                                    depth = Convert.ToInt32(dpth)
                                    If depth <= notchDepth Then
                                        attrRef.Visible = True
                                    End If
                                Catch
                                End Try
                            ElseIf attrRef.Tag.StartsWith("ADDFAB2") Then
                                ' ADDFAB2 attributes appear only when notchDepth is positive.
                                If notchDepth > 0 Then
                                    attrRef.Visible = True
                                End If
                            End If
                        End If

                        'Set Block Attribute Value
                        If attributeValues.ContainsKey(attrRef.Tag) Then
                            ' The caller's text is matched by tag using the dictionary's own
                            ' comparer; an unmatched tag keeps the definition's default text.
                            attrRef.TextString = attributeValues(attrRef.Tag)
                        Else
                            attrRef.TextString = attrdef.TextString
                        End If
                        ' Recomputes the alignment point after the text changes, which matters for
                        ' text that is not left-justified.
                        attrRef.AdjustAlignment(m_dwgDatabase)
                        listOfAttrRef.Add(attrRef)
                    End If
                Next

                'Now we add attributes to block reference
                For Each attrRef As AttributeReference In listOfAttrRef
                    ' The attributes are gathered first and appended only after the definition has
                    ' been fully read.
                    blkRef.AttributeCollection.AppendAttribute(attrRef)
                    myTrans.AddNewlyCreatedDBObject(attrRef, True)
                Next

                Dim et As Entity = blkRef
                If et IsNot Nothing Then
                    ' Scaling and then rotation both use insPoint as the base, so the insertion
                    ' point stays fixed. rotAng is in radians about the world Z axis; for example,
                    ' scale 2 with π/2 doubles the size and turns the block a quarter turn
                    ' counterclockwise.
                    Dim mat As Matrix3d = Matrix3d.Scaling(blkScale, insPoint)
                    et.TransformBy(mat)
                    mat = Matrix3d.Rotation(rotAng, New Vector3d(0.0, 0.0, 1.0), insPoint)
                    et.TransformBy(mat)
                End If

                'Set the dynamic parameter properties, if any, to the block instances
                For Each propDst As DynamicBlockReferenceProperty In blkRef.DynamicBlockReferencePropertyCollection
                    If dynamicParameterValues.ContainsKey(propDst.PropertyName) Then
                        ' The caller's integer is an index into the property's allowed values. For
                        ' example, with allowed values {0, 10, 20}, index 1 sets 10. An index
                        ' outside the array throws, and the Catch turns that into a Null result
                        ' with nothing committed.
                        Dim allowedValues() As Object = propDst.GetAllowedValues
                        Dim idx As Integer = dynamicParameterValues(propDst.PropertyName)
                        propDst.Value = allowedValues(idx)
                    End If
                Next

                '
                'Commit Transaction
                '
                myTrans.Commit()
                myTrans.Dispose()

            End Using
        Catch ex As System.Exception
            returnValue = ObjectId.Null
        End Try
        Return returnValue
    End Function

    '
    'Get the entity from given object id
    '
    Public Function GetEntity(ByVal id As ObjectId) As Entity
        Dim returnValue As Entity
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = m_dwgDatabase.TransactionManager

        Using myTrans As Transaction = tm.StartTransaction
            ' The third argument True also returns erased objects. The object is fetched inside
            ' this short transaction and returned after it commits.
            returnValue = m_dwgDatabase.TransactionManager.GetObject(id, OpenMode.ForRead, True)
            myTrans.Commit()
        End Using
        Return returnValue
    End Function
End Class

''' <summary>
''' Holds the settings for one insertion. Properties can be changed between construction and
''' InsertBlock, and the resulting instance id is kept for GetExtents.
''' </summary>
Public Class BlockInsertHelper

    'BlkName
    Dim m_blockName As String = ""

    'Insert Point of the Block
    Dim m_insPoint As Point3d = New Point3d()

    'Block scale
    Dim m_blockScale As Double = 1.0

    'Block rotation angle
    Dim m_rotationAngle As Double = 0.0

    'Redefine Block definations
    Dim m_redefineBlock As Boolean = False

    'Block Attribute(s)
    Dim m_attributeValues As Dictionary(Of String, String) = New Dictionary(Of String, String)

    'Dynamic Parameters Only Notch Support
    Dim m_dynamicPropertyValues As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)

    'Block Support Folders
    Dim m_supportPathList As List(Of String) = New List(Of String)

    'The DWG File
    Dim m_dwgFile As DwgDatabase = Nothing

    'The block instance
    Dim m_blockInstanceId As ObjectId = ObjectId.Null

    'Scale the Block
    Public Property BlockScale() As Double
        Get
            Return m_blockScale
        End Get
        Set(ByVal Value As Double)
            m_blockScale = Value
        End Set
    End Property

    'Rotate the Block
    Public Property RotationAngle() As Double
        Get
            Return m_rotationAngle
        End Get
        Set(ByVal Value As Double)
            m_rotationAngle = Value
        End Set
    End Property

    'Redefine the Block
    Public Property RedefineBlock() As Boolean
        Get
            Return m_redefineBlock
        End Get
        Set(ByVal Value As Boolean)
            ' When True, InsertBlock imports from file even if a live definition already exists.
            m_redefineBlock = Value
        End Set
    End Property

    'Block Support Folder
    Public Property SupportPathList() As List(Of String)
        Get
            Return m_supportPathList
        End Get
        Set(ByVal Value As List(Of String))
            ' The list is held by reference, and ResolvePath reads whichever list is current when
            ' InsertBlock runs.
            m_supportPathList = Value
        End Set
    End Property

    '
    'Default Constructor
    '
    Public Sub New()
    End Sub

    '
    'Resolve the Block Full PathName and FileName
    '
    Private Function ResolvePath() As String
        Dim blkFullPathName As String = ""
        ' Folders are tried in order. A "\" is added unless the folder already ends in a
        ' separator, and ".DWG" is appended when missing. For example, folders {"C:\A", "D:\B\"}
        ' and name "DOOR" try "C:\A\DOOR.DWG" and then "D:\B\DOOR.DWG". The result is "" when the
        ' list is empty or no file exists.
        For Each supPath As String In m_supportPathList
            blkFullPathName = supPath
            If blkFullPathName.EndsWith("\") OrElse blkFullPathName.EndsWith("/") Then
                blkFullPathName = blkFullPathName + m_blockName
            Else
                blkFullPathName = blkFullPathName + "\" + m_blockName
            End If
            If Not blkFullPathName.ToUpper.EndsWith(".DWG") Then blkFullPathName = blkFullPathName + ".DWG"
            If File.Exists(blkFullPathName) Then Exit For 'Found then break
            blkFullPathName = ""
        Next
        Return blkFullPathName
    End Function

    '
    'Block Name is Case Sensitive, so better to keep all names in Upper Case
    '
    Public Sub New(ByVal blkName As String, ByVal insPoint As Point3d, ByVal dwgFile As DwgDatabase)
        Me.New()
        ' The uppercased name is what IsBlockDefinationExists checks. Unlike the BlockName setter,
        ' this constructor keeps a ".DWG" suffix.
        m_blockName = blkName.ToUpper
        m_insPoint = insPoint
        m_dwgFile = dwgFile
    End Sub

    '
    'Insert Block
    '
    Public Function InsertBlock() As Boolean
        Dim ReturnValue As Boolean
        ' This starts as the uppercased name. When an import runs, ImportBlock overwrites it
        ' through ByRef with the lowercased file-derived name, and InsertBlock then looks up that
        ' name.
        Dim blkFileName = m_blockName

        '
        'Check block defination exists or not
        '
        If m_redefineBlock OrElse Not m_dwgFile.IsBlockDefinationExists(m_blockName) Then
            '
            'If block defination does not(re-define ) exists, then Import Block
            '
            ReturnValue = m_dwgFile.ImportBlock(ResolvePath(), blkFileName)
            ' A failed import stops here with False and no reference created.
            If Not ReturnValue Then Return ReturnValue
        End If

        '
        'Insert the Block in Model Space
        '
        m_blockInstanceId = m_dwgFile.InsertBlock(blkFileName, m_insPoint, _
                                                   m_blockScale, m_rotationAngle, _
                                                   m_attributeValues, Me.m_dynamicPropertyValues)

        ' Success means DwgDatabase produced a non-Null reference id.
        Return Not m_blockInstanceId.IsNull

    End Function

    '
    'Get Extents of the Block
    '
    Public Function GetExtents() As Extents3d
        ' Before a successful InsertBlock the id is Null, so this returns the zero-size box.
        Return GetExtents(m_dwgFile, m_blockInstanceId)
    End Function

    '
    'Get Extents of the Block
    '
    Public Shared Function GetExtents(ByVal dwgFile As DwgDatabase, ByVal blockInstanceId As ObjectId) As Extents3d
        ' Measures any reference given by id in the given drawing; the instance method measures
        ' the inserted one. Returned unchanged, as a zero-size box at the origin, when the id is
        ' Null or no entity contributes extents.
        Dim returnValue As New Extents3d(New Point3d(0, 0, 0), New Point3d(0, 0, 0))
        If blockInstanceId <> ObjectId.Null Then
            Dim blkDef As DBObjectCollection = New DBObjectCollection
            Using myTrans As Transaction = blockInstanceId.Database.TransactionManager.StartTransaction
                Dim blkRef As BlockReference = TryCast(dwgFile.GetEntity(blockInstanceId), BlockReference)
                ' Explode yields transformed copies that are not added to any database; they are
                ' read after the transaction ends and disposed below.
                blkRef.Explode(blkDef)
            End Using
            Dim firstEntity As Boolean = True
            For i As Integer = 0 To blkDef.Count - 1 Step 1
                Dim ent As Entity = TryCast(blkDef(i), Entity)

                ' AttributeDefinition derives from DBText, so exploded attribute pieces are
                ' skipped along with plain text.
                If TypeOf ent Is DBText OrElse TypeOf ent Is MText Then
                    Continue For
                End If
                ' Hidden pieces do not widen the box, so invisible notch geometry does not count.
                If Not ent.Visible Then
                    Continue For
                End If
                Try
                    If firstEntity Then
                        ' The first measured piece sets the box and later pieces grow it. A piece
                        ' whose extents cannot be computed throws and is skipped by the empty
                        ' Catch.
                        returnValue.Set(ent.GeometricExtents.MinPoint, ent.GeometricExtents.MaxPoint)
                        firstEntity = False
                    Else
                        returnValue.AddExtents(ent.GeometricExtents)
                    End If
                Catch
                End Try
            Next
            For Each ent As DBObject In blkDef
                ' The exploded copies belong to no database, so each one is disposed here once
                ' measuring is done.
                ent.Dispose()
            Next
        End If
        Return returnValue
    End Function


    'BlkName
    Public Property BlockName() As String
        Get
            Return m_blockName
        End Get
        Set(ByVal Value As String)
            ' The name is uppercased, and every ".DWG" occurrence is removed when it ends with
            ' one. For example, "door.dwg" becomes "DOOR".
            m_blockName = Value.ToUpper
            If m_blockName.EndsWith(".DWG") Then
                m_blockName = m_blockName.Replace(".DWG", "")
            End If
        End Set
    End Property

    'InsPoint
    Public Property InsPoint() As Point3d
        Get
            Return m_insPoint
        End Get
        Set(ByVal Value As Point3d)
            m_insPoint = Value
        End Set
    End Property

    'AttributeValues
    Public Property AttributeValues() As Dictionary(Of String, String)
        Get
            Return m_attributeValues
        End Get
        Set(ByVal Value As Dictionary(Of String, String))
            ' The dictionary is stored by reference, so changes the caller makes before
            ' InsertBlock still take effect.
            m_attributeValues = Value
        End Set
    End Property

    'DynamicPropertyValues
    Public Property DynamicPropertyValues() As Dictionary(Of String, Integer)
        Get
            Return m_dynamicPropertyValues
        End Get
        Set(ByVal Value As Dictionary(Of String, Integer))
            m_dynamicPropertyValues = Value
        End Set
    End Property

    'Block Instance Id
    Public Property BlockInstanceId() As ObjectId
        Get
            Return m_blockInstanceId
        End Get
        Set(ByVal Value As ObjectId)
            ' Setting the id lets the instance GetExtents measure whatever reference the id names.
            m_blockInstanceId = Value
        End Set
    End Property
End Class
