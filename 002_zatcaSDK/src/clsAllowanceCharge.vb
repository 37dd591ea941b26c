''' <summary>
''' Holds the values of one allowance or charge entry as plain strings. Each property stores and
''' returns its value unchanged, with no parsing or checking, and every field starts as the empty
''' string. The AutoDual class interface exposes these properties to COM clients through a generated
''' dual interface. clsInvoice keeps instances in an array that its AllowanceChargeCount sizes and
''' its default indexed property reaches, so entries are assigned only after that count is set.
''' </summary>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)>
Public Class clsAllowanceCharge
        Private vTaxCategory As String = ""
        Private vPercent As String = ""
        Private vTaxSchemeID As String = ""
        ''' <summary>
        ''' Kept as free text: nothing restricts it to a true/false form, so any formatting the
        ''' output needs is the caller's job.
        ''' </summary>
        Private vChargeIndicator As String = ""
        Private vAllowanceTotalAmount As String = ""
        Private vAllowanceChargeReason As String = ""


        Public Property ChargeIndicator() As String
            Get
                Return vChargeIndicator
            End Get
            Set(value As String)
                vChargeIndicator = value
            End Set
        End Property

        Public Property AllowanceChargeReason() As String
            Get
                Return vAllowanceChargeReason
            End Get
            Set(value As String)
                vAllowanceChargeReason = value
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

        Public Property TaxSchemeID() As String
            Get
                Return vTaxSchemeID
            End Get
            Set(value As String)
                vTaxSchemeID = value
            End Set
        End Property

    End Class
