''' <summary>
''' Holds values in public read-write auto-properties with no logic or checks, so each value starts
''' as Nothing, zero or False until a caller sets it.
''' </summary>
Public Class VeTamDan
    ' Properties
    Property TenCK As String
    Property SoLuongCK As Double
    Property Btd As Double
    Property Ltd As Double
    Property Htd As Double
    Property NorlazoVeThep As Double

    'Thep
    Property DKx As Double
    Property ax As Double
    Property DKy As Double
    Property ay As Double
    Property DKxt As Double
    Property axt As Double
    Property DKyt As Double
    Property ayt As Double
    Property cco2lopthep As Boolean
    Property ccomoccau As Boolean
    Property SLmc As Double
    Property DKmc As Double


    'Thep Ke
    Property ccothepke As Boolean
    Property DKKe As Double
    Property ake As Double


    ''thiết diện
    Property ccoVgoc As Boolean
    ''' <summary>
    ''' As a String, this starts as Nothing rather than one of the listed names, so readers must
    ''' handle an unset value.
    ''' </summary>
    Property tietDienV As String 'Tam Dan 1, Dam Go Nam
    Property Tylebanve As Double
    Property chonLoaiThep As Double 'Tron, Mat Cat, Thu Cong
    Property Mocthep As Double
    Property ccoHienRaiThep As Boolean
End Class
