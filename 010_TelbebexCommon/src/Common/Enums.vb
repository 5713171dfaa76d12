Namespace Common

    ''' <summary>
    ''' The right of the active user on a command or control (UserSecurity.Security.GetControlSetting).
    ''' </summary>
    ''' <remarks>A command with no right set is available: PaymentsEditForm reads 0 as "not set by the
    ''' administrator", and operationsForm enables a menu item when CBool of the setting is False.</remarks>
    Public Enum PermisionType
        Available = 0
        Disabled = 1
    End Enum

    ''' <summary>What is done to a payment, passed on to the cash book (CashBook.GetDescription).</summary>
    Public Enum PaymentAction
        Insert = 0
        Update = 1
        Delete = 2
    End Enum

    ''' <summary>Where a change of a nomenclature comes from, for Goods/Partners.LogNomenclatureData.</summary>
    Public Enum TNomenclatureActionSource
        Add = 0
        Edit = 1
        nasRecipe = 2
        nasRecipeDelete = 3
        PriceRevaluationEdit = 4
        PriceRevaluationEndPricing = 5
    End Enum

End Namespace
