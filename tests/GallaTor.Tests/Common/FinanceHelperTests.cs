/*
 * Checks the bank-account helpers: a RIB key is validated and the RIB turned into a French IBAN, a
 * long digit string is reduced modulo a number, and text is encoded as Code 128 characters with
 * start, checksum and stop.
 */
using GallaTor.Common;
using GallaTor.Extensions;
using Xunit;

namespace GallaTor.Tests.Common;

public class FinanceHelperTests
{
    [Fact]
    public void AValidRibChecksAndConvertsToIban()
    {
        Assert.True(FinanceHelper.CheckRib("30004", "00550", "00012345678", "40"));
        Assert.False(FinanceHelper.CheckRib("30004", "00550", "00012345678", "41"));
        Assert.Equal("FR7630004005500001234567840", FinanceHelper.ConvertirRibVersIban("30004", "00550", "00012345678", "40"));
        // 1234567891234 mod 10000 keeps the last four digits, 1234.
        Assert.Equal(1234, StringExtensions.ToModulo("1234567891234", 10000));
    }

    [Fact]
    public void AnInvalidRibIsRefusedForIban()
    {
        Assert.Throws<InvalidRibException>(() => FinanceHelper.ConvertirRibVersIban("30004", "00550", "00012345678", "41"));
    }

    [Fact]
    public void Code128SwitchesToTableCForDigitsAndEndsWithChecksumAndStop()
    {
        // "12345678": table C start (210), pairs 12 34 56 78 (+32), checksum, stop (211).
        string code = CodeBarre.ChaineVersCodeBarre128("12345678");
        Assert.Equal(new[] { 210, 12 + 32, 34 + 32, 56 + 32, 78 + 32 }, code.Take(5).Select(c => (int)c));
        // Here (105 + 12 + 68 + 168 + 312) % 103 = 47, which is below 95, so the expected
        // character is 47 + 32 = 79.
        int checksum = (105 + 12 * 1 + 34 * 2 + 56 * 3 + 78 * 4) % 103;
        Assert.Equal(checksum + (checksum < 95 ? 32 : 105), code[5]);
        Assert.Equal(211, code[6]);

        // Text stays in table B (start 209).
        Assert.Equal(209, CodeBarre.ChaineVersCodeBarre128("AB")[0]);
        Assert.Throws<InvalidCodeBarreStringException>(() => CodeBarre.ChaineVersCodeBarre128("é"));
    }
}
