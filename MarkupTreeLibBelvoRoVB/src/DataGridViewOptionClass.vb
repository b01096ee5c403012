''' <summary>
''' Holds two independent on/off options, HeaderOnly and ListOnly, which are both false by default;
''' nothing here stops both from being true at once.
''' </summary>
Public Class DataGridViewOptionClass

   Private mHeaderOnly As Boolean = False
   Private mListOnly As Boolean = False

   Public Property HeaderOnly() As Boolean

      Get
         Return mHeaderOnly
      End Get

      Set(ByVal value As Boolean)
         mHeaderOnly = value
      End Set

   End Property

   Public Property ListOnly() As Boolean

      Get
         Return mListOnly
      End Get

      Set(ByVal value As Boolean)
         mListOnly = value
      End Set

   End Property

End Class
