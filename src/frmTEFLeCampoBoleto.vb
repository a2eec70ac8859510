''' <summary>
''' Reads a bill's bar code or typed line for SiTef command 35: the cheque form with a smaller
''' font, so that the longest line (48 digits) fits the field.
''' </summary>
Public Class frmTEFLeCampoBoleto

End Class
