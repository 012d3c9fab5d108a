' Side selector with two values: Trai = 0, Phai = 1.
Namespace Dimcot
Public Enum Ben
    Trai = 0
    Phai = 1
End Enum
End Namespace
