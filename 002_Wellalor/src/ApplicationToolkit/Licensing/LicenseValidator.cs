using System;

namespace Wellalor.ApplicationToolkit.Licensing
{
    /// <summary>
    /// The licence server's answer for one product on one computer, asked once when built.
    /// </summary>
    public class LicenseValidator
    {
        private readonly QlmLicenseLib.LicenseAnswer _answer;

        public LicenseValidator(ProductInfo productInfo, string computerID)
        {
            _answer = new QlmLicenseLib.LicenseServer().Validate(productInfo.ID, computerID, productInfo.CustomData1, productInfo.CustomData2, productInfo.CustomData3);
        }

        public bool IsEvaluation
        {
            get { return _answer.IsEvaluation; }
        }

        public bool IsSubscription
        {
            get { return _answer.IsSubscription; }
        }

        public DateTime ExpiryDate
        {
            get { return _answer.ExpiryDate; }
        }
    }
}
