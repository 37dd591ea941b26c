''' <summary>
''' Holds one tax category entry of an invoice as strings: taxable and tax amounts, category and
''' percent, a reason code and reason, the tax scheme, and allowance/charge fields. Every field
''' starts as the empty string and every property stores and returns its value unchanged, so no
''' amount is computed from another. clsInvoice keeps instances in an array that TaxCateCount sizes
''' and its TaxCategoryList property reaches. Entries are assigned after that count is set, since
''' resetting the count discards them.
''' </summary>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
Public Class clsTaxCategory
        Private vTaxableAmount As String = ""
        Private vTaxableAmountCry As String = ""
        Private vTaxAmount As String = ""
        Private vTaxCategory As String = ""
        Private vPercent As String = ""
        Private vReasonCode As String = ""
        Private vReason As String = ""
        Private vTaxSchemeID As String = ""
        ''' <summary>
        ''' These three allowance/charge fields have the same names as those in clsAllowanceCharge
        ''' but are separate storage; no code links a tax category to the invoice's allowance list.
        ''' </summary>
        Private vChargeIndicator As String = ""
        Private vAllowanceTotalAmount As String = ""
        Private vAllowanceChargeReason As String = ""


        Public Property AllowanceChargeReason() As String
            Get
                Return vAllowanceChargeReason
            End Get
            Set(value As String)
                vAllowanceChargeReason = value
            End Set
        End Property

        Public Property ChargeIndicator() As String
            Get
                Return vChargeIndicator
            End Get
            Set(value As String)
                vChargeIndicator = value
            End Set
        End Property

        Public Property AllowanceTotalAmount() As String
            Get
                Return vAllowanceTotalAmount
            End Get
            Set(value As String)
                vAllowanceTotalAmount = value
            End Set
        End Property

        ''' <summary>
        ''' TaxableAmount and TaxableAmountCry are independent; setting one does not update the
        ''' other, and neither is checked against TaxAmount or Percent.
        ''' </summary>
        Public Property TaxableAmount() As String
            Get
                Return vTaxableAmount
            End Get
            Set(value As String)
                vTaxableAmount = value
            End Set
        End Property

        Public Property TaxableAmountCry() As String
            Get
                Return vTaxableAmountCry
            End Get
            Set(value As String)
                vTaxableAmountCry = value
            End Set
        End Property

        Public Property TaxAmount() As String
            Get
                Return vTaxAmount
            End Get
            Set(value As String)
                vTaxAmount = value
            End Set
        End Property

        Public Property TaxCategory() As String
            Get
                Return vTaxCategory
            End Get
            Set(value As String)
                vTaxCategory = value
            End Set
        End Property

        Public Property Percent() As String
            Get
                Return vPercent
            End Get
            Set(value As String)
                vPercent = value
            End Set
        End Property

        ''' <summary>
        ''' ReasonCode and Reason are stored separately with no lookup between them, so a caller
        ''' changing one must set the other to match.
        ''' </summary>
        Public Property ReasonCode() As String
            Get
                Return vReasonCode
            End Get
            Set(value As String)
                vReasonCode = value
            End Set
        End Property

        Public Property Reason() As String
            Get
                Return vReason
            End Get
            Set(value As String)
                vReason = value
            End Set
        End Property

        Public Property TaxSchemeID() As String
            Get
                Return vTaxSchemeID
            End Get
            Set(value As String)
                vTaxSchemeID = value
            End Set
        End Property

    End Class
