/*
 * Declares the three registration states (expired, trial, registered) that a registration dialog
 * can hold.
 */
namespace LinkedInProfileGrabber.GUI {
    using System.Xml.Serialization;
    using System.Windows;
    using System.Windows.Controls;
    using MahApps.Metro;
    using MahApps.Metro.Controls;
    using ActivationHandler;
    
    
    /// <summary>
    /// Registration
    /// </summary>
    public enum RegistrationStatus {
        
        /// <summary>
        /// Expired is declared first, so it has the value 0 and is what any unset
        /// RegistrationStatus field or default(RegistrationStatus) holds.
        /// </summary>
        Expired,
        
        /// <summary>
        /// Trial
        /// </summary>
        Trial,
        
        /// <summary>
        /// Registered
        /// </summary>
        Registered,
    }
}
