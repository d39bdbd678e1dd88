using System;

namespace WRDB.Interfaces
{
    /// <summary>
    /// Class: clsWRDB
    /// 
    /// An interface that allows communication with WRDB.
    /// </summary>
    /// 
    [CLSCompliant(true)]
    public interface clsWRDB
    {
        // Mapping-related subroutines and functions
        void ShowMainFormMW();
        System.Windows.Forms.Form GetMainFormMW();
        void CloseMainFormMW();
        /// <summary>
        /// Set-only and typed as object, so the host can pass its map without this contract
        /// referencing its type.
        /// </summary>
        object MapWin { set; }
        
        // Closed event, used for when the user closes WRDB to continue
        public delegate void ClosedEventHandler();
        /// <summary>
        /// Raised when the user closes WRDB, so the host can continue.
        /// </summary>
        event ClosedEventHandler Closed;

        /// <summary>
        /// Coordinates are screen pixels, not map units.
        /// </summary>
        void MapMouseMove(int ScreenX, int ScreenY);
        void MapExtentsChanged();
        void ShapesSelected();
    }
}
