/*
 * Names two units of information, Bit (0) and Byte (1), as int values.
 */
namespace CommonInfrastructure.Common.Core.Enums
{
    public enum EUnitInformation : int
    {
        Bit, Byte
    }
}
