/*
 * Checks that settings written through Options persist: each value set is read back unchanged, and
 * two are also read straight from their registry subkeys under the current user's Software\MB-Comm
 * key. Then it checks the null cases: a null port name leaves the stored name in place, and null
 * stop bits read back as null.
 */
using System.IO.Ports;
using Microsoft.Win32;
using Xunit;

namespace MBUtils.Tests
{
    public class OptionsTests
    {
        [Fact]
        public void SettingsRoundTripThroughTheirRegistryKeys()
        {
            Options.InterfaceLanguage = 1031;
            Options.TerminalFont = "Courier New, 12pt";
            Options.Paths.SendFilePath = "/tmp/send";
            // The Mimic and Caltelio port names differ, so a swap between the two keys would fail
            // the asserts.
            Options.Mimic.PortName = "/dev/pts/7";
            Options.Caltelio.Port.Name = "/dev/pts/8";
            Options.Caltelio.Port.BaudRate = 19200;
            Options.Caltelio.Port.Parity = Parity.Even;
            Options.Caltelio.Port.StopBits = StopBits.Two;
            Options.Caltelio.Port.USBReliableTransfer = true;

            Assert.Equal(1031, Options.InterfaceLanguage);
            Assert.Equal("Courier New, 12pt", Options.TerminalFont);
            Assert.Equal("/tmp/send", Options.Paths.SendFilePath);
            Assert.Equal("/dev/pts/7", Options.Mimic.PortName);
            Assert.Equal("/dev/pts/8", Options.Caltelio.Port.Name);
            Assert.Equal(19200, Options.Caltelio.Port.BaudRate);
            Assert.Equal(Parity.Even, Options.Caltelio.Port.Parity);
            Assert.Equal(StopBits.Two, Options.Caltelio.Port.StopBits);
            Assert.True(Options.Caltelio.Port.USBReliableTransfer);

            // The port settings live in the Caltelio\Port subkey and the Mimic port in Mimic.
            using (RegistryKey port = Registry.CurrentUser.OpenSubKey(@"Software\MB-Comm\Caltelio\Port"))
                Assert.Equal(19200, (int)port.GetValue("BaudRate"));
            using (RegistryKey mimic = Registry.CurrentUser.OpenSubKey(@"Software\MB-Comm\Mimic"))
                Assert.Equal("/dev/pts/7", mimic.GetValue("Port"));

            // Setting a null port name keeps the stored one.
            Options.Caltelio.Port.Name = null;
            // The null write above must not overwrite the stored name.
            Assert.Equal("/dev/pts/8", Options.Caltelio.Port.Name);

            // Null parity and stop bits remove the stored values, also when none is stored.
            Options.Caltelio.Port.StopBits = null;
            Options.Caltelio.Port.Parity = null;
            // The second null write runs when no parity is stored any more, so it must not throw.
            Options.Caltelio.Port.Parity = null;
            Assert.Null(Options.Caltelio.Port.StopBits);
        }
    }
}
