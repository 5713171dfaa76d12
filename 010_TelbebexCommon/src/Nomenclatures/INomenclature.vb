Imports Telbebex.Data

Namespace Nomenclatures

    ''' <summary>
    ''' A list of the warehouse (goods, partners, objects, users, currencies) that the documents
    ''' load, search and pick from.
    ''' </summary>
    Public Interface INomenclature

        ''' <summary>
        ''' How many entries a Find or Search matched. The callers name each outcome in several
        ''' ways; the names of one outcome share its value.
        ''' </summary>
        Enum SearchResultsType
            ''' <summary>Nothing matched.</summary>
            NoResults = 0
            srtNone = 0
            rstNone = 0
            ssNothing = 0
            EmptyResult = 0
            ''' <summary>Exactly one entry matched; it is the current entry.</summary>
            SingleResult = 1
            Found = 1
            ssFound = 1
            ItemFound = 1
            OneResult = 1
            SingleMatch = 1
            SingleRowFound = 1
            SingleSelection = 1
            SearchResultFound = 1
            srtSearchComplete = 1
            srtFullMatch = 1
            srtOne = 1
            srExist = 1
            Exact = 1
            ''' <summary>More than one entry matched; the first of them is the current entry.</summary>
            MultipleResults = 2
            MULTIPLE_RESULTS = 2
            NotUnique = 2
        End Enum

        ReadOnly Property NomenclatureDataSet() As DataSet
        ReadOnly Property AutoCompleteSource() As AutoCompleteStringCollection
        Sub Load()
        Function Find(ByVal id As Long) As SearchResultsType
        Function Find(ByVal text As Object, ByVal exactOnly As Boolean) As SearchResultsType
        Function Search(ByVal text As String) As SearchResultsType

    End Interface

End Namespace
