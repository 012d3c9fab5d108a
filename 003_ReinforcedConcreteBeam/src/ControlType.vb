''' <summary>
''' Names the integer codes 0 to 4 for five kinds of form control.
''' </summary>
Public Enum ControlType As Integer
	TEXTBOX = 0
	CHECKBOX = 1
	RADIOBUTTON = 2
	LISTVIEW = 3
	COMBOBOX = 4
End Enum
