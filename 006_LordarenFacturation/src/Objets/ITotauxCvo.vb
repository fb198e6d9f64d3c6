Namespace Objets
    ''' <summary>
    ''' Totaux C.V.O par espèce d'un élément facturé (facture, cotisation, article, bilan...).
    ''' </summary>
    Public Interface ITotauxCvo

        ''' <summary>
        ''' All members are read-only, so callers only read these totals; how each one is computed,
        ''' HasCvo included, is left to the implementing type.
        ''' </summary>
        ReadOnly Property HasCvo As Boolean
        ReadOnly Property CvoBovin As MontantCvo
        ReadOnly Property CvoForfaitBovin As MontantCvo
        ReadOnly Property CvoOvin As MontantCvo
        ReadOnly Property CvoCaprin As MontantCvo
        ReadOnly Property CvoOvinCaprin As MontantCvo
        ReadOnly Property CvoForfaitOC As MontantCvo
        ReadOnly Property CvoEquin As MontantCvo
        ReadOnly Property CvoVolaille As MontantCvo
        ''' <summary>
        ''' The interface sets no relation between CvoTotal, CvoNombreEspeces and the per-species
        ''' amounts above.
        ''' </summary>
        ReadOnly Property CvoTotal As MontantCvo
        ReadOnly Property CvoNombreEspeces As Integer
        ReadOnly Property EspeceDictionary As EspeceCvoDictionary

    End Interface
End Namespace
