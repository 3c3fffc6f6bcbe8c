' Holds one field's name, type character, length and decimal count.
Namespace PolyMap
Public Structure dbrechdr
    Dim fldname As String
    Dim fieldtyp As Char
    Dim fieldlength As Integer
    Dim fielddecimalcount As Integer
End Structure


End Namespace
