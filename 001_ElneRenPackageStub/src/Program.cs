/*
 * Shows one Ukrainian information box telling the user to start this update from within ElneRen,
 * then exits.
 */
using System;
using System.Windows.Forms;

namespace ElneRen.PackageStub
{
    internal static class Program
    {
        /// <summary>
        /// Windows Forms dialogs expect the calling thread to be a single-threaded apartment.
        /// </summary>
        [STAThread]
        private static void Main()
        {
            MessageBox.Show(
                "Цей пакет оновлення обробляється програмою ElneRen. Запустіть оновлення з програми.",
                "ElneRen Update Package",
                MessageBoxButtons.OK,
                MessageBoxIcon.Information
            );
        }
    }
}
