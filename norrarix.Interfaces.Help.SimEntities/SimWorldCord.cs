/*
 * Holds one named point as a code, a decimal latitude and longitude, a height and a description,
 * exposed through the ISimWorldCord interface. The constructors fill different subsets of these
 * values. Clone builds a separate instance from the current values, and ToString joins all five
 * into one readable line.
 */
namespace norrarix.Interfaces.Help.SimEntities {
    using norrarix.Interfaces;

    public class SimWorldCord : ISimWorldCord {
        private string _Code;

        private string _Description;

        private double _LatitudeDecimal;

        private double _LongitudeDecimal;

        private double _Height;

        /// <summary>
        /// The numeric values stay at their default of 0. Only the two strings are set, so neither
        /// starts as null.
        /// </summary>
        public SimWorldCord () {
            this.Code = string.Empty;
            this.Description = string.Empty;
        }
        /// <summary>
        /// Height stays 0 and Description stays null here, unlike the parameterless constructor,
        /// which sets Description to an empty string.
        /// </summary>
        public SimWorldCord (string mCode, double mLatDecimal, double mLonDecimal) {
            this.Code = mCode;
            this.LatitudeDecimal = mLatDecimal;
            this.LongitudeDecimal = mLonDecimal;
        }

        /// <summary>
        /// Description is left null with this constructor.
        /// </summary>
        public SimWorldCord (string mCode, double mLatDecimal, double mLonDecimal, double mHeight) {
            this.Code = mCode;
            this.LatitudeDecimal = mLatDecimal;
            this.LongitudeDecimal = mLonDecimal;
            this.Height = mHeight;
        }

        /// <summary>
        /// Height keeps its default of 0.
        /// </summary>
        public SimWorldCord (string mCode, double mLatDecimal, double mLonDecimal, string mDescription) {
            this.Code = mCode;
            this.LatitudeDecimal = mLatDecimal;
            this.LongitudeDecimal = mLonDecimal;
            this.Description = mDescription;
        }

        public SimWorldCord (string mCode, double mLatDecimal, double mLonDecimal, double mHeight, string mDescription) {
            this.Code = mCode;
            this.LatitudeDecimal = mLatDecimal;
            this.LongitudeDecimal = mLonDecimal;
            this.Height = mHeight;
            this.Description = mDescription;
        }

        /// <summary>
        /// Builds a new instance through the five-argument constructor from this instance's values,
        /// so later changes to either object leave the other untouched.
        /// </summary>
        public ISimWorldCord Clone(ISimWorldCord other) {
            return new SimWorldCord(Code, this.LatitudeDecimal, this.LongitudeDecimal, this.Height, this.Description);
        }

        public string Code {
            get {
                return this._Code;
            }
            set {
                this._Code = value;
            }
        }

        public string Description {
            get {
                return this._Description;
            }
            set {
                this._Description = value;
            }
        }

        public double LatitudeDecimal {
            get {
                return this._LatitudeDecimal;
            }
            set {
                this._LatitudeDecimal = value;
            }
        }

        public double LongitudeDecimal {
            get {
                return this._LongitudeDecimal;
            }
            set {
                this._LongitudeDecimal = value;
            }
        }

        public double Height {
            get {
                return this._Height;
            }
            set {
                this._Height = value;
            }
        }

        /// <summary>
        /// The numbers are formatted with the current culture, and a null Description adds nothing.
        /// For Code "A", latitude 1.5, longitude 2 and height 0 with no description, this gives "A
        /// , Lat = 1.5 , Lon = 2 , Height = 0 , Description = ".
        /// </summary>
        public override string ToString() {
            return Code + " , Lat = " + this.LatitudeDecimal + " , Lon = " + this.LongitudeDecimal + " , Height = " + this.Height + " , Description = " + this.Description;
        }
    }
}
