''' <summary>
''' Six UI control kinds; values run from 0 in declared order.
''' </summary>
Public Enum ControlType
    TEXTBOX
    CHECKBOX
    RADIOBUTTON
    LISTVIEW
    COMBOBOX
    LISTBOX
End Enum
