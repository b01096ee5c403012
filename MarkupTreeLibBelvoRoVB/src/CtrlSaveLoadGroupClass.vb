''' <summary>
''' Passes each control name it is given to CreateThread on the DataClass instance supplied when it
''' was constructed.
''' </summary>
Public Class CtrlSaveLoadGroupClass

   Private mData As DataClass

   Sub New(ByVal vData As DataClass)

      mData = vData

   End Sub

   Public Sub AddControlName(ByVal vName As String)

      mData.CreateThread(vName)

   End Sub

End Class
