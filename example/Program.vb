''' <summary>Creates a company, two of its members and a contract through the controllers, then reads them back.</summary>
Module Program
    Sub Main()
        Dim companies As New CompanyInfoController()
        Dim members As New MembersInfoController()
        Dim contracts As New MembersContractsController()

        ' CompanyID is left unset here. The later calls read company.CompanyID after
        ' CreateCompanyInfo, so they rely on that call writing the new key back into this object.
        Dim company As New CompanyInfo With {.PortalID = 0, .corp_name = "Example Cleaning Co", .IsActive = True, .city = "Springfield", .state = "IL"}
        companies.CreateCompanyInfo(company)
        members.CreateMembersInfo(New MembersInfo With {.CompanyID = company.CompanyID, .firstname = "Ann", .lastname = "Owner", .BusinessRole = "Owner", .IsActive = True})
        members.CreateMembersInfo(New MembersInfo With {.CompanyID = company.CompanyID, .firstname = "Bob", .lastname = "Helper", .BusinessRole = "Staff", .IsActive = True})
        ' #2024-01-15# is a Visual Basic date literal. Term is a string, and the output below
        ' prints it as a number of years.
        contracts.CreateMembersContracts(New MembersContracts With {.CompanyID = company.CompanyID, .Title = "Franchise agreement", .ContractDate = #2024-01-15#, .Term = "10"})

        For Each c In companies.GetCompanyInfoByCompanyId(company.CompanyID)
            Console.WriteLine("Company {0}: {1}, {2} {3}", c.CompanyID, c.corp_name, c.city, c.state)
        Next
        For Each m In members.GetMembersInfosByCompanyId(company.CompanyID)
            Console.WriteLine("  Member {0}: {1} {2} ({3})", m.memberID, m.firstname, m.lastname, m.BusinessRole)
        Next
        For Each k In contracts.GetMembersContractssByCompanyId(company.CompanyID)
            ' {2:yyyy-MM-dd} formats ContractDate, so the contract created above prints as
            ' 2024-01-15.
            Console.WriteLine("  Contract {0}: {1}, signed {2:yyyy-MM-dd}, term {3} years", k.MemberContractID, k.Title, k.ContractDate, k.Term)
        Next
    End Sub
End Module
