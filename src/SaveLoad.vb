''' <summary>
''' Left-pads a number with zeros to a given width, e.g. DlinaStr(3, 1) gives "001"; longer numbers
''' stay unchanged.
''' </summary>
Module SaveLoad
    Function DlinaStr(ByVal Dlina As Integer, ByVal StrB As Integer) As String      '->>>   001 из 1, 201 из 201 (1 из 4)
        Dim Chislo As String = CStr(StrB)
        Dim Nuli As String = ""
        For I As Integer = 1 To Dlina - Chislo.Length
            Nuli &= "0"
        Next
        DlinaStr = Nuli & Chislo
    End Function

End Module
