' Holds each currency's letter code as the member name and its numeric code as the value, and a
' DisplayAttribute from this namespace adds a readable name to each field. No methods are defined
' here. Callers go three ways: they cast a number to a member, use ToString on a member to get the
' letters, or read the attribute on the member's field by reflection. Everything comes from the
' Enum type and the attribute reader, so a change to a name, number or label here changes what
' those calls return.
Imports System.ComponentModel.DataAnnotations

''' <summary>
''' Member names are the ISO 4217 alphabetic codes, and values are the numeric codes. Casting a
''' numeric code gives the member, and ToString gives the letters: CType(643, Iso4217).ToString() is
''' "RUB". Display names are read from DisplayAttribute on each field by reflection. Zero is not a
''' member, so an unassigned Iso4217 holds 0 and its ToString is "0". Enum.GetValues returns members
''' sorted by number, not in this alphabetical order, so ALL (8) comes before AED (784).
''' </summary>
Public Enum Iso4217
    ''' <summary>
    ''' Members are kept in alphabetical order of the code, so a new code goes at its letter
    ''' position. Its value must still be the standard numeric code, because callers cast stored
    ''' numbers back to members. A number that is not listed still casts without error: CType(1000,
    ''' Iso4217).ToString() gives "1000", so use Enum.IsDefined to test whether a value is a known
    ''' code.
    ''' </summary>
    <Display(Name:="UAE Dirham")> AED = 784
    ''' <summary>
    ''' No attribute here sets ResourceType, so DisplayAttribute.GetName returns these English
    ''' strings unchanged and the display names are not localized.
    ''' </summary>
    <Display(Name:="Afghani")> AFN = 971
    ''' <summary>
    ''' Numbers below 100 are stored without leading zeros. The standard three-digit form needs
    ''' padding, for example 8.ToString("D3") gives "008".
    ''' </summary>
    <Display(Name:="Lek")> ALL = 8
    <Display(Name:="Armenian Dram")> AMD = 51
    <Display(Name:="Netherlands Antillean Guilder")> ANG = 532
    <Display(Name:="Kwanza")> AOA = 973
    <Display(Name:="Argentine Peso")> ARS = 32
    <Display(Name:="Australian Dollar")> AUD = 36
    <Display(Name:="Aruban Florin")> AWG = 533
    <Display(Name:="Azerbaijanian Manat")> AZN = 944
    <Display(Name:="Convertible Mark")> BAM = 977
    <Display(Name:="Barbados Dollar")> BBD = 52
    <Display(Name:="Taka")> BDT = 50
    <Display(Name:="Bulgarian Lev")> BGN = 975
    <Display(Name:="Bahraini Dinar")> BHD = 48
    <Display(Name:="Burundi Franc")> BIF = 108
    <Display(Name:="Bermudian Dollar")> BMD = 60
    <Display(Name:="Brunei Dollar")> BND = 96
    <Display(Name:="Boliviano")> BOB = 68
    <Display(Name:="Mvdol")> BOV = 984
    <Display(Name:="Brazilian Real")> BRL = 986
    <Display(Name:="Bahamian Dollar")> BSD = 44
    <Display(Name:="Ngultrum")> BTN = 64
    <Display(Name:="Pula")> BWP = 72
    <Display(Name:="Belarussian Ruble")> BYR = 974
    <Display(Name:="Belize Dollar")> BZD = 84
    <Display(Name:="Canadian Dollar")> CAD = 124
    <Display(Name:="Congolese Franc")> CDF = 976
    <Display(Name:="WIR Euro")> CHE = 947
    <Display(Name:="Swiss Franc")> CHF = 756
    <Display(Name:="WIR Franc")> CHW = 948
    <Display(Name:="Unidad de Fomento")> CLF = 990
    <Display(Name:="Chilean Peso")> CLP = 152
    <Display(Name:="Yuan Renminbi")> CNY = 156
    <Display(Name:="Colombian Peso")> COP = 170
    <Display(Name:="Unidad de Valor Real")> COU = 970
    <Display(Name:="Costa Rican Colon")> CRC = 188
    <Display(Name:="Peso Convertible")> CUC = 931
    <Display(Name:="Cuban Peso")> CUP = 192
    <Display(Name:="Cabo Verde Escudo")> CVE = 132
    <Display(Name:="Czech Koruna")> CZK = 203
    <Display(Name:="Djibouti Franc")> DJF = 262
    <Display(Name:="Danish Krone")> DKK = 208
    <Display(Name:="Dominican Peso")> DOP = 214
    <Display(Name:="Algerian Dinar")> DZD = 12
    <Display(Name:="Egyptian Pound")> EGP = 818
    <Display(Name:="Nakfa")> ERN = 232
    <Display(Name:="Ethiopian Birr")> ETB = 230
    ''' <summary>
    ''' Conversion works both ways: CInt(Iso4217.EUR) gives 978, and CType(978, Iso4217) gives EUR.
    ''' A stored number keeps its meaning if a member is later renamed, but a stored name does not.
    ''' </summary>
    <Display(Name:="Euro")> EUR = 978
    <Display(Name:="Fiji Dollar")> FJD = 242
    <Display(Name:="Falkland Islands Pound")> FKP = 238
    <Display(Name:="Pound Sterling")> GBP = 826
    <Display(Name:="Lari")> GEL = 981
    <Display(Name:="Ghana Cedi")> GHS = 936
    <Display(Name:="Gibraltar Pound")> GIP = 292
    <Display(Name:="Dalasi")> GMD = 270
    <Display(Name:="Guinea Franc")> GNF = 324
    <Display(Name:="Quetzal")> GTQ = 320
    <Display(Name:="Guyana Dollar")> GYD = 328
    <Display(Name:="Hong Kong Dollar")> HKD = 344
    <Display(Name:="Lempira")> HNL = 340
    <Display(Name:="Croatian Kuna")> HRK = 191
    <Display(Name:="Gourde")> HTG = 332
    <Display(Name:="Forint")> HUF = 348
    <Display(Name:="Rupiah")> IDR = 360
    <Display(Name:="New Israeli Sheqel")> ILS = 376
    <Display(Name:="Indian Rupee")> INR = 356
    <Display(Name:="Iraqi Dinar")> IQD = 368
    <Display(Name:="Iranian Rial")> IRR = 364
    <Display(Name:="Iceland Krona")> ISK = 352
    <Display(Name:="Jamaican Dollar")> JMD = 388
    <Display(Name:="Jordanian Dinar")> JOD = 400
    <Display(Name:="Yen")> JPY = 392
    <Display(Name:="Kenyan Shilling")> KES = 404
    <Display(Name:="Som")> KGS = 417
    <Display(Name:="Riel")> KHR = 116
    <Display(Name:="Comoro Franc")> KMF = 174
    <Display(Name:="North Korean Won")> KPW = 408
    ''' <summary>
    ''' Some display names share words, such as "Won" here and "North Korean Won" for KPW. A lookup
    ''' from user text that matches on part of a display name can find more than one currency, while
    ''' the letter code matches only one.
    ''' </summary>
    <Display(Name:="Won")> KRW = 410
    <Display(Name:="Kuwaiti Dinar")> KWD = 414
    <Display(Name:="Cayman Islands Dollar")> KYD = 136
    <Display(Name:="Tenge")> KZT = 398
    <Display(Name:="Kip")> LAK = 418
    <Display(Name:="Lebanese Pound")> LBP = 422
    <Display(Name:="Sri Lanka Rupee")> LKR = 144
    <Display(Name:="Liberian Dollar")> LRD = 430
    <Display(Name:="Loti")> LSL = 426
    <Display(Name:="Libyan Dinar")> LYD = 434
    <Display(Name:="Moroccan Dirham")> MAD = 504
    <Display(Name:="Moldovan Leu")> MDL = 498
    <Display(Name:="Malagasy Ariary")> MGA = 969
    <Display(Name:="Denar")> MKD = 807
    <Display(Name:="Kyat")> MMK = 104
    <Display(Name:="Tugrik")> MNT = 496
    <Display(Name:="Pataca")> MOP = 446
    <Display(Name:="Ouguiya")> MRO = 478
    <Display(Name:="Mauritius Rupee")> MUR = 480
    <Display(Name:="Rufiyaa")> MVR = 462
    <Display(Name:="Kwacha")> MWK = 454
    <Display(Name:="Mexican Peso")> MXN = 484
    ''' <summary>
    ''' GetName returns the display name exactly as written, parentheses included. Code that builds
    ''' labels from it gets the whole string.
    ''' </summary>
    <Display(Name:="Mexican Unidad de Inversion (UDI)")> MXV = 979
    <Display(Name:="Malaysian Ringgit")> MYR = 458
    <Display(Name:="Mozambique Metical")> MZN = 943
    <Display(Name:="Namibia Dollar")> NAD = 516
    <Display(Name:="Naira")> NGN = 566
    <Display(Name:="Cordoba Oro")> NIO = 558
    <Display(Name:="Norwegian Krone")> NOK = 578
    <Display(Name:="Nepalese Rupee")> NPR = 524
    <Display(Name:="New Zealand Dollar")> NZD = 554
    <Display(Name:="Rial Omani")> OMR = 512
    <Display(Name:="Balboa")> PAB = 590
    <Display(Name:="Nuevo Sol")> PEN = 604
    <Display(Name:="Kina")> PGK = 598
    <Display(Name:="Philippine Peso")> PHP = 608
    <Display(Name:="Pakistan Rupee")> PKR = 586
    <Display(Name:="Zloty")> PLN = 985
    <Display(Name:="Guarani")> PYG = 600
    <Display(Name:="Qatari Rial")> QAR = 634
    <Display(Name:="New Romanian Leu")> RON = 946
    <Display(Name:="Serbian Dinar")> RSD = 941
    ''' <summary>
    ''' Enum.Parse(GetType(Iso4217), "RUB") returns this member, and so does the numeric string
    ''' "643". Matching is case-sensitive unless ignoreCase is True, so "rub" throws. A numeric
    ''' string such as "1000" parses without error into a value that is not a member.
    ''' </summary>
    <Display(Name:="Russian Ruble")> RUB = 643
    <Display(Name:="Rwanda Franc")> RWF = 646
    <Display(Name:="Saudi Riyal")> SAR = 682
    <Display(Name:="Solomon Islands Dollar")> SBD = 90
    <Display(Name:="Seychelles Rupee")> SCR = 690
    <Display(Name:="Sudanese Pound")> SDG = 938
    <Display(Name:="Swedish Krona")> SEK = 752
    <Display(Name:="Singapore Dollar")> SGD = 702
    <Display(Name:="Saint Helena Pound")> SHP = 654
    <Display(Name:="Leone")> SLL = 694
    <Display(Name:="Somali Shilling")> SOS = 706
    <Display(Name:="Surinam Dollar")> SRD = 968
    <Display(Name:="South Sudanese Pound")> SSP = 728
    <Display(Name:="Dobra")> STD = 678
    <Display(Name:="El Salvador Colon")> SVC = 222
    <Display(Name:="Syrian Pound")> SYP = 760
    <Display(Name:="Lilangeni")> SZL = 748
    <Display(Name:="Baht")> THB = 764
    <Display(Name:="Somoni")> TJS = 972
    <Display(Name:="Turkmenistan New Manat")> TMT = 934
    <Display(Name:="Tunisian Dinar")> TND = 788
    ''' <summary>
    ''' This apostrophe is a typographic character, not the ASCII one. The file's encoding must keep
    ''' it, or the text that GetName returns will change.
    ''' </summary>
    <Display(Name:="Pa’anga")> TOP = 776
    ''' <summary>
    ''' Brackets are needed because TRY is a Visual Basic keyword. The member name, and so its
    ''' ToString, is still "TRY".
    ''' </summary>
    <Display(Name:="Turkish Lira")> [TRY] = 949
    <Display(Name:="Trinidad and Tobago Dollar")> TTD = 780
    <Display(Name:="New Taiwan Dollar")> TWD = 901
    <Display(Name:="Tanzanian Shilling")> TZS = 834
    <Display(Name:="Hryvnia")> UAH = 980
    <Display(Name:="Uganda Shilling")> UGX = 800
    <Display(Name:="US Dollar")> USD = 840
    ''' <summary>
    ''' Some entries are funds, precious metals, testing or no-currency codes rather than
    ''' circulating money. Code that lists currencies for users may need to filter them.
    ''' </summary>
    <Display(Name:="US Dollar (Next day)")> USN = 997
    <Display(Name:="Uruguay Peso en Unidades Indexadas (URUIURUI)")> UYI = 940
    <Display(Name:="Peso Uruguayo")> UYU = 858
    <Display(Name:="Uzbekistan Sum")> UZS = 860
    <Display(Name:="Bolivar")> VEF = 937
    <Display(Name:="Dong")> VND = 704
    <Display(Name:="Vatu")> VUV = 548
    <Display(Name:="Tala")> WST = 882
    ''' <summary>
    ''' The X-prefixed members from XAF to XUA, plus XXX, sit together in alphabetical order. Their
    ''' numbers run from 950 to 999 in no fixed order, so a numeric range test does not match the
    ''' letter grouping.
    ''' </summary>
    <Display(Name:="CFA Franc BEAC")> XAF = 950
    <Display(Name:="Silver")> XAG = 961
    <Display(Name:="Gold")> XAU = 959
    <Display(Name:="Bond Markets Unit European Composite Unit (EURCO)")> XBA = 955
    <Display(Name:="Bond Markets Unit European Monetary Unit (E.M.U.-6)")> XBB = 956
    <Display(Name:="Bond Markets Unit European Unit of Account 9 (E.U.A.-9)")> XBC = 957
    <Display(Name:="Bond Markets Unit European Unit of Account 17 (E.U.A.-17)")> XBD = 958
    <Display(Name:="East Caribbean Dollar")> XCD = 951
    <Display(Name:="SDR (Special Drawing Right)")> XDR = 960
    <Display(Name:="CFA Franc BCEAO")> XOF = 952
    <Display(Name:="Palladium")> XPD = 964
    <Display(Name:="CFP Franc")> XPF = 953
    <Display(Name:="Platinum")> XPT = 962
    <Display(Name:="Sucre")> XSU = 994
    ''' <summary>
    ''' XTS is a normal member and passes Enum.IsDefined. A membership check alone therefore does
    ''' not keep the testing code out of real amounts.
    ''' </summary>
    <Display(Name:="Codes specifically reserved for testing purposes")> XTS = 963
    <Display(Name:="ADB Unit of Account")> XUA = 965
    ''' <summary>
    ''' 999 is the largest value in this enum.
    ''' </summary>
    <Display(Name:="The codes assigned for transactions where no currency is involved")> XXX = 999
    <Display(Name:="Yemeni Rial")> YER = 886
    <Display(Name:="Rand")> ZAR = 710
    <Display(Name:="Zambian Kwacha")> ZMW = 967
    ''' <summary>
    ''' If a new member reuses an existing number, ToString on that number returns one of the two
    ''' names with no guaranteed choice. Casting stored data would then become ambiguous, so every
    ''' number must appear only once.
    ''' </summary>
    <Display(Name:="Zimbabwe Dollar")> ZWL = 932
End Enum
