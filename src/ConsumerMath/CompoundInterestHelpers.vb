Namespace ConsumerMath

    ''' <summary>
    ''' Codes stored in the Integer SolveFor and CompoundingRate of compound interest templates
    ''' and value sets.
    ''' </summary>
    Public Module CompoundInterestHelpers

        ''' <summary>
        ''' The value a problem asks for; the template editor lists them in this order.
        ''' </summary>
        Public Enum SolveFor
            interest = 0
            principal = 1
            time = 2
            rate = 3
            balance = 4
        End Enum

        ''' <summary>
        ''' The compounding period, as the position of the rate in the "Compounding Rates" list.
        ''' </summary>
        Public Enum CompoundingRate
            annually = 0
            semiannually = 1
            quarterly = 2
            monthly = 3
            weekly = 4
            daily = 5
        End Enum

    End Module

End Namespace
