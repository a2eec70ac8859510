''' <summary>
''' Reads a bill's bar code (44 digits) or typed line (47 or 48 digits) for SiTef command 35;
''' everything else is the cheque form's.
''' </summary>
Public Class frmTEFLeCampoBoleto

    Protected Overrides Function Dica() As String
        Return "Código de barras ou linha digitável: " & TamMin & " a " & TamMax & " dígitos"
    End Function

End Class
