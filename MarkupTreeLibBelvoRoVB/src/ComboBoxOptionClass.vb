''' <summary>
''' Holds a single on/off SaveListItems option, which stays false until a caller sets it.
''' </summary>
Public Class ComboBoxOptionClass

   Private mSaveListItems As Boolean = False

   Public Property SaveListItems() As Boolean
      Get
         Return mSaveListItems

      End Get
      Set(ByVal value As Boolean)
         mSaveListItems = value

      End Set
   End Property

End Class
