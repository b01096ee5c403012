''' <summary>
''' Holds one on/off HeaderOnly option, which is false by default and read and written straight
''' through its backing field.
''' </summary>
Public Class ListViewOptionClass

   Private mHeaderOnly As Boolean = False

   Public Property HeaderOnly() As Boolean

      Get
         Return mHeaderOnly
      End Get

      Set(ByVal value As Boolean)
         mHeaderOnly = value
      End Set

   End Property

End Class
