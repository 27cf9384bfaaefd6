// Stand-in for the real Lanterex20 web API, not the real service: the admin API (login, accounts,
// password change and reset). Reset mails are not sent: they are written to the log and kept in StandIn.Mails.
using System.ComponentModel.DataAnnotations;
using System.Text.Json;
using Microsoft.AspNetCore.Authorization;

namespace Lanterex.WebApi;

public static class AdminApi
{
    public static void Map(RouteGroupBuilder admin, Db db)
    {
        admin.MapPost("authenticate", [AllowAnonymous] async (HttpContext c) =>
        {
            var login = await Read<Authenticate>(c);
            var account = db.All<Account>(0).FirstOrDefault(a => a.UserName == login.UserName && a.Password != null && a.Password == login.Password)
                ?? throw new ApiError(401, "Wrong user name or password");
            var token = Db.NewToken();
            db.Tokens[token] = account.Id;
            c.Response.Headers["X-Token"] = token;
            var dataBase = db.Find<DataBase>(0, account.DataBaseId);
            return StandIn.Ok(new LoginResult { Account = (Account)Db.Out(account), BaseAddress = db.CustomerUrl, CloudActive = dataBase?.Active == true, CustomerCode = dataBase?.Name });
        });

        admin.MapPost("account/changepassword", async (HttpContext c) =>
        {
            var change = await Read<AccountChangePassword>(c);
            var account = (Account)Crud.Existing(db, 0, typeof(Account), change.AccountId);
            var me = (Account)c.Items["account"];
            if (me.Id != account.Id && me.Role != AccountRoles.Admin) throw new ApiError(403, "Only an administrator may change another account's password");
            if (account.Password != change.CurrentPassword)
                throw new ApiError(400, "Validation failed") { Errors = new Dictionary<string, string[]> { ["CurrentPassword"] = new[] { "The current password is wrong" } } };
            SetPassword(account, change.NewPassword, "NewPassword");
            return StandIn.Ok(Db.Out(account));
        });

        admin.MapPost("account/passwordreset", [AllowAnonymous] async (HttpContext c, ILogger<Db> log) =>
        {
            var request = await Read<RequestPasswordReset>(c);
            var account = db.All<Account>(0).FirstOrDefault(a => a.UserName == request.UserName)
                ?? throw new ApiError(404, $"No account '{request.UserName}'");
            var token = Db.NewToken();
            db.ResetTokens[token] = (account.Id, DateTime.UtcNow.AddHours(1));
            var mail = $"To: {account.EMail}\nSubject: Password reset\n\n{request.ReturnUrl}?token={token}";
            StandIn.Mails.Add(mail);
            log.LogInformation("Mail not sent, shown here:\n{Mail}", mail);
            return Results.Ok();
        });

        admin.MapPost("account/validateresettoken/{token}", [AllowAnonymous] (string token) =>
        {
            ResetAccount(db, token);
            return Results.Ok();
        });

        admin.MapPost("account/newpassword", [AllowAnonymous] async (HttpContext c) =>
        {
            var confirm = await Read<ConfirmPasswordReset>(c);
            SetPassword(ResetAccount(db, confirm.Token ?? ""), confirm.Password, "Password");
            db.ResetTokens.Remove(confirm.Token);
            return Results.Ok();
        });

        Crud.Map(admin, Configuration.Endpoints[typeof(Account)], typeof(Account), db);
    }

    public static async Task<T> Read<T>(HttpContext c) =>
        await JsonSerializer.DeserializeAsync<T>(c.Request.Body, StandIn.Json) ?? throw new ApiError(400, "A body is required");

    private static Account ResetAccount(Db db, string token) =>
        db.ResetTokens.TryGetValue(token, out var reset) && reset.Expires > DateTime.UtcNow
            ? db.Find<Account>(0, reset.AccountId) ?? throw new ApiError(400, "The reset token is not valid")
            : throw new ApiError(400, "The reset token is not valid or has expired");

    /// <summary>
    /// The new password must meet the rule of Account.Password.
    /// </summary>
    private static void SetPassword(Account account, string password, string field)
    {
        var errors = new List<ValidationResult>();
        if (password == null || !Validator.TryValidateProperty(password, new ValidationContext(account) { MemberName = nameof(Account.Password) }, errors))
            throw new ApiError(400, "Validation failed") { Errors = new Dictionary<string, string[]> { [field] = errors.Select(e => e.ErrorMessage).DefaultIfEmpty("A password is required").ToArray() } };
        account.Password = password;
    }
}
