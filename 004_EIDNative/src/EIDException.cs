/*
 * Declares a serializable exception for the EIDNative namespace and a subtype derived from it, so
 * a handler for EIDException also receives EIDMissingException.
 */
namespace EIDNative {
    using System;
    
    
    [System.Serializable()]
    public class EIDException : System.Exception {
        public EIDException() {
        }
        public EIDException(string message) : 
		base(message) {
        }
        /// <summary>
        /// Rebuilds the exception from serialized data by passing the data on to System.Exception.
        /// </summary>
        protected EIDException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : 
		base(info, context) {
        }
        public EIDException(string message, System.Exception innerException) : 
		base(message, innerException) {
        }
    }
    /// <summary>
    /// Code catching EIDException also catches this type, because of the inheritance.
    /// </summary>
    [System.Serializable]
	public class EIDMissingException : EIDException {
		public EIDMissingException(string message) : base(message) {
		}
		
		public EIDMissingException() {
		}
		
		/// <summary>
		/// Forwards serialized data through EIDException, which passes it on to System.Exception.
		/// </summary>
		protected EIDMissingException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : 
				base(info, context) {
		}
		
		public EIDMissingException(string message, System.Exception innerException) : 
				base(message, innerException) {
		}
	}
}
