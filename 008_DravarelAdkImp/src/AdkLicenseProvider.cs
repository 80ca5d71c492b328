using System;
using Dravarel.Adk.Internal;
using System.ComponentModel;

namespace Dravarel.AdkImp
{
    public class AdkLicenseProvider : LicenseProvider
    {
        /// <summary>
        /// The key comes from the licence manager's validation. allowExceptions is not consulted.
        /// </summary>
        public override License GetLicense(LicenseContext context, Type type, Object instance, Boolean allowExceptions)
        {
            return new AdkLicense(AdkLicenseManager.ValidateLicense(type, instance, context));
        }
    }

    internal class AdkLicense : License, IDisposable
    {
        private String m_licenseKey;

        public AdkLicense(String licenseKey)
        {
            this.m_licenseKey = licenseKey;
        }

        /// <summary>
        /// There is no native state to free, so Dispose has nothing to release.
        /// </summary>
        private void disposeUnmanaged()
		{
			
		}

        public override String ToString()
        {
            return String.Format("AdkLicense({0})", m_licenseKey);
        }

        public override String LicenseKey
        {
            get { return this.m_licenseKey; }
        }

        /// <summary>
        /// The option is not consulted, so every option reports as licensed.
        /// </summary>
        public Boolean isLicensed(AdkLicenseOptions option)
        {
			return true;
        }

        protected virtual void Dispose([System.Runtime.InteropServices.MarshalAs(
			System.Runtime.InteropServices.UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				// clean up any managed resources here
				// (e.g. GDI+ objects, forms, etc.)
				this.disposeUnmanaged();
			}
		}

        public sealed override void Dispose()
        {
            Dispose(true);
            // Take yourself off the Finalization queue
            // to prevent finalization code for this object
            // from executing a second time.
            GC.SuppressFinalize(this);
        }
    }
}
