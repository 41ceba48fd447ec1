/*
 * Holds a result set of invoice issuer registrations: a top-level update date, count and divide
 * number, plus a list of per-registration records of the nested model. Every value is a string, so
 * nothing is parsed or checked here and callers convert dates and numbers themselves. All
 * properties are plain get/set pairs over private fields, and both classes have empty
 * parameterless constructors. Dispose holds no resources; it only marks the object disposed.
 */
using System;
using System.Collections.Generic;

namespace CommonData
{
    public class InvoiceInfo : IDisposable
    {
        private bool disposedValue;

        private string _lastUpdateDate;

        /// <summary>
        /// Stored as text, so a caller that needs a number must parse it and handle null or
        /// non-numeric values.
        /// </summary>
        private string _count;

        private string _divideNumber;

        /// <summary>
        /// The constructor does not create this list, so announcement is null until a caller
        /// assigns one; check it before iterating.
        /// </summary>
        private List<InvoiceInfoModel> _announcement;

        public InvoiceInfo()
        {
        }

        /// <summary>
        /// disposing is true when called from Dispose(). The managed-cleanup branch is empty and no
        /// finalizer exists, so the call only marks the object disposed.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                if (disposing)
                {
                }

            }
            // Assigned on every call, repeat calls included; the result is the same because the
            // flag only ever becomes true.
            disposedValue = true;
        }

        public void Dispose()
        {
            // このコードを変更しないでください。クリーンアップ コードを上の Dispose(bool disposing) に記述します。
            Dispose(true);
            // No finalizer is declared in this class, so this only matters for a subclass that
            // adds one.
            GC.SuppressFinalize(this);
        }

        public string lastUpdateDate { get => _lastUpdateDate; set => _lastUpdateDate = value; }

        public string count { get => _count; set => _count = value; }

        public string divideNumber { get => _divideNumber; set => _divideNumber = value; }

        public List<InvoiceInfoModel> announcement { get => _announcement; set => _announcement = value; }

        /// <summary>
        /// One registration record. No field has a default, so any value not assigned reads as
        /// null.
        /// </summary>
        public class InvoiceInfoModel
        {
            private string _sequenceNumber;

            private string _registratedNumber;

            private string _process;

            private string _correct;

            private string _kind;

            private string _country;

            private string _latest;

            /// <summary>
            /// The date fields hold unparsed text, and this class enforces no format on them.
            /// </summary>
            private string _registrationDate;

            private string _updateDate;

            private string _disposalDate;

            private string _expireDate;

            private string _address;

            /// <summary>
            /// Prefecture and city codes are strings, so their text, including any leading zeros,
            /// is kept exactly as assigned.
            /// </summary>
            private string _addressPrefectureCode;

            private string _addressCityCode;

            private string _addressRequest;

            private string _addressRequestPrefectureCode;

            private string _addressRequestCityCode;

            private string _kana;

            private string _name;

            private string _addressInside;

            private string _addressInsidePrefectureCode;

            private string _addressInsideCityCode;

            private string _tradeName;

            private string _popularName_previousName;

            public InvoiceInfoModel()
            {
            }

            public string sequenceNumber { get => _sequenceNumber; set => _sequenceNumber = value; }

            public string registratedNumber { get => _registratedNumber; set => _registratedNumber = value; }

            public string process { get => _process; set => _process = value; }

            public string correct { get => _correct; set => _correct = value; }

            public string kind { get => _kind; set => _kind = value; }

            public string country { get => _country; set => _country = value; }

            public string latest { get => _latest; set => _latest = value; }

            public string registrationDate { get => _registrationDate; set => _registrationDate = value; }

            public string updateDate { get => _updateDate; set => _updateDate = value; }

            public string disposalDate { get => _disposalDate; set => _disposalDate = value; }

            public string expireDate { get => _expireDate; set => _expireDate = value; }

            public string address { get => _address; set => _address = value; }

            public string addressPrefectureCode { get => _addressPrefectureCode; set => _addressPrefectureCode = value; }

            public string addressCityCode { get => _addressCityCode; set => _addressCityCode = value; }

            public string addressRequest { get => _addressRequest; set => _addressRequest = value; }

            public string addressRequestPrefectureCode { get => _addressRequestPrefectureCode; set => _addressRequestPrefectureCode = value; }

            public string addressRequestCityCode { get => _addressRequestCityCode; set => _addressRequestCityCode = value; }

            public string kana { get => _kana; set => _kana = value; }

            public string name { get => _name; set => _name = value; }

            public string addressInside { get => _addressInside; set => _addressInside = value; }

            public string addressInsidePrefectureCode { get => _addressInsidePrefectureCode; set => _addressInsidePrefectureCode = value; }

            public string addressInsideCityCode { get => _addressInsideCityCode; set => _addressInsideCityCode = value; }

            public string tradeName { get => _tradeName; set => _tradeName = value; }

            public string popularName_previousName { get => _popularName_previousName; set => _popularName_previousName = value; }
        }
    }
}
