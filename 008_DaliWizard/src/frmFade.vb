''' <summary>
''' Fills one listbox for either fade times or fade rates; call the matching Prime method before
''' setting FadeTime or FadeRate. Fade times use values 0–15, so list index equals value, while
''' rates use 1–15.
''' </summary>
Public Class frmFade

    Property FadeTime() As Byte
        Get
            Return CType(lstItems.SelectedIndex, Byte)
        End Get
        Set(ByVal Value As Byte)
            lstItems.SelectedIndex = CInt(Value)
        End Set
    End Property

    Sub PrimeFadeTime()
        Dim i As Byte

        'Add the 16 possible fade times into the listbox
        lstItems.Items.Clear()
        For i = 0 To 15
            lstItems.Items.Add(FadeTimeText(i, True, True))
        Next
    End Sub

    Property FadeRate() As Byte
        Get
            ' List index is offset by one for rates, so index 0 reads as rate 1 and index 14 as
            ' rate 15.
            Return CType(lstItems.SelectedIndex + 1, Byte)
        End Get
        Set(ByVal Value As Byte)
            lstItems.SelectedIndex = CInt(Value - 1)
        End Set
    End Property

    Sub PrimeFadeRate()
        Dim i As Byte

        'Add the 15 possible fade rates into the listbox
        lstItems.Items.Clear()
        For i = 1 To 15
            lstItems.Items.Add(FadeRateText(i, True, True))
        Next
    End Sub
End Class
