using System;

namespace Wellalor.ApplicationToolkit.Licensing
{
    /// <summary>
    /// One product's licence on this computer: its settings, the computer's ID and the validator
    /// that asked the licence server about it.
    /// </summary>
    public class LicensingManager
    {
        public LicensingManager(ProductInfo productInfo)
        {
            ProductInfo = productInfo;
            ComputerID = Environment.MachineName;
            Validator = new LicenseValidator(productInfo, ComputerID);
        }

        public ProductInfo ProductInfo { get; private set; }

        public string ComputerID { get; private set; }

        public LicenseValidator Validator { get; private set; }
    }
}
