Imports ValreRa.NetzFrame.Syztem
Imports ValreRa.NetzFrame.Data

''' <summary>
''' Members number implicitly from 0, so Null = 0 and Support = 1, matching the integers sent.
''' </summary>
<Serializable()> Public Enum ProductType
    Null
    Support ' = 1
    AlbeMex
    WebzDesk
    NewProduct
    ServerWWD
    WebzDeveloper
End Enum
<Serializable()> Public Enum CreditCardType
    Null
    Visa
    Mastercard
    Amex
    Discover
End Enum
