/*
 * Grant type choices with lowercase snake-case names, so ToString returns strings such as
 * refresh_token.
 */
namespace Barcode_Printer.Enums
{
    public enum GrantType
    {
        authorization_code,
        none,
        password,
        refresh_token,
        client_credentials
    }
}
