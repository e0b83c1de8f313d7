''' <summary>
''' Typed DataSet of the Cottages tables States and Guests. daStates and daGuests make both
''' tables on Fill through their table mappings.
''' </summary>
Public Class dsStatesGuests
    Inherits System.Data.DataSet

End Class
