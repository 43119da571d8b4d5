/*
 * Builds a label view model for one product id and checks the text the label shows: the price with
 * any promotion total, the memo, the other-information line and the barcode data. Settings changed
 * through StartTests.Setting reload the shared settings, so each later Label call in the same test
 * reads them.
 */
using System;
using BarcodePrinter.ViewModels;
using Xunit;

namespace BarcodePrinter.Tests
{
    /// <summary>The rules a label's text rests on, for products of the stand-in shop's database.</summary>
    public class LabelTextTests : Ui
    {
        /// <summary>
        /// Each call makes a new label and fills it for one product id, so edits made to an earlier
        /// label never carry into the next call.
        /// </summary>
        private static LabelTextVM Label(long productId)
        {
            var label = new BarcodeLabelVM();
            label.UpdateLabelText(productId);
            return label.LabelTextVM;
        }

        [Fact]
        public void Price_DropsCentsFromTenThousandTruncatesBelowAndAddsThePromotionTotal()
        {
            // At ten thousand or more the cents are dropped and thousands are grouped, so the
            // price shows as P12,345.
            Assert.Equal("P12,345", Label(1005).ProductPrice);

            var chips = Label(1003);
            Assert.Equal("P25.00  P66.00", chips.ProductPrice);
            Assert.Equal("RP".PadRight(20) + " WSP", chips.Memo);

            // A three-decimal price is cut to two decimals, not rounded: 12.349 shows as 12.34,
            // and the promotion total stays 66.00.
            chips.EditableProductPrice = "12.349";
            Assert.Equal("P12.34  P66.00", chips.ProductPrice);

            // This is the same product with a promotion quantity of 0, so after Update the price
            // is shown alone.
            var samePriceNoPromotion = new Models.Product(1003, chips.Branch) { PromotionQuantity = 0 };
            chips = Label(1003);
            chips.Update(samePriceNoPromotion);
            Assert.Equal("P25.00", chips.ProductPrice);
        }

        [Fact]
        public void OtherInformation_JoinsPrefixDateCodesAndThePriceCode()
        {
            StartTests.Setting("ProductDisplayDate", "1");
            StartTests.Setting("DisplayBranchPrefix", "1");
            StartTests.Setting("DisplayOtherInfoWholeSalePrice", "1");

            Assert.Equal("1" + DateTime.Today.AddDays(-5).ToString("MM/yy") + " 0012 1017 KRKE 70", Label(1001).OtherInformation);
            Assert.Equal("100/00 0007 0088 BRLK 23", Label(1003).OtherInformation);
        }

        [Fact]
        public void BarcodeData_TakesThePackageBarcodeAndCutsEAN13ToTwelveDigits()
        {
            var milk = Label(1001);
            milk.IsPackageSelected = true;
            Assert.Equal("480001234599", milk.Data);
            Assert.Equal("P880.00", milk.ProductPrice);

            StartTests.Setting("BarcodeDataType", "1");
            StartTests.Setting("BarcodeType", "1");
            Assert.Equal("480001234567", Label(1001).Data);
        }
    }
}
