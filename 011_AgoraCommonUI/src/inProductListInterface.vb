' Declares a contract for setting a product by its code and then reading back its lookup details.
#Region "inProductListInterface"

Public Interface inProductListInterface

    Sub CloseForm()

    Function SetProduct(ByVal ProductCode As String) As Boolean

    Function GetDetails() As csProductLookupDetails

    Sub Help(ByVal ProductCode As String)

End Interface

#End Region
