Namespace Operations.ServiceRSGE.Enums

    ''' <summary>
    ''' Starts at 1, so Other is 2 and 0 has no name.
    ''' </summary>
    Public Enum WaybillTransports
        Vehicle = 1                     'ТС
        Other                           'Друго
    End Enum

    ''' <summary>
    ''' Signed byte so that Revoked can be -2; -1 and values from 3 up have no name.
    ''' </summary>
    Public Enum WaybillStatuses As SByte
        Saved = 0
        Active
        Closed
        Revoked = -2
    End Enum

    ''' <summary>
    ''' Inner is 1, Transport 2 and NoTransport 3; 0 has no name.
    ''' </summary>
    Public Enum WaybillTypes As Byte
        Inner = 1           'Накладна за внтрешен пренос
        Transport           'Транспортна накладна
        NoTransport         'Документ без транспорт
    End Enum

    ''' <summary>
    ''' Explicit codes: 6 is skipped because Centimeter restarts at 7, so Pack is 14, and 15 to 98
    ''' are unused before Other = 99.
    ''' </summary>
    Public Enum WaybillMeasurements
        Item = 1            'Брой (Единица)
        Kg                  'Килограм
        Gram                'Грам
        Liter               'Литър
        Ton                 'Тон
        Centimeter = 7      'Сантиметър
        Meter               'Метър
        Kilometer           'Километър
        SquareMeter         'Квадратен метър
        SquareCentimeter    'Квадратен сантиметър
        CubicMeter          'Куб. метър
        Milliliter          'Милилитър
        Pack                'Опаковка
        Other = 99          'Друго
    End Enum

End Namespace
