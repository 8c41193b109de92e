/*
 * Checks three static helpers with fixed inputs: number detection, the mapping of on-screen order
 * states to the Chinese status strings kept in the database, and the repair of Chinese text that
 * was read as Latin-1.
 */
using System.Text;
using DORVOLIO.Restaurant;
using DORVOLIO.Restaurant.Service;
using Xunit;

namespace CsTests
{
    public class RserviceTests
    {
        [Theory]
        [InlineData("12", true)]
        [InlineData("3.5", true)]
        [InlineData("", false)]
        [InlineData(null, false)]
        [InlineData("abc", false)]
        public void IsNumeric_takes_numbers_in_invariant_form(object value, bool expected)
        {
            Assert.Equal(expected, Rservice.IsNumeric(value));
        }

        /// <summary>
        /// Any name outside the four listed falls back to the paid status, 已结账.
        /// </summary>
        [Theory]
        [InlineData("Pagado", "已结账")]
        [InlineData("Pagando", "结账中")]
        [InlineData("En servicio", "服务中")]
        [InlineData("Borrado", "注销")]
        [InlineData("anything else", "已结账")]
        public void TransStatus_maps_screen_names_to_stored_status(string screen, string stored)
        {
            Assert.Equal(stored, Rservice.TransStatus(screen));
        }

        [Fact]
        public void Chinese_names_read_as_Latin1_from_the_other_POS_come_back()
        {
            // "米饭" is 4 GB2312 bytes; read as Latin-1 they become 4 one-byte characters, and
            // Latin1ToGB2312 turns them back into the 2 original characters.
            var stored = Encoding.GetEncoding("iso-8859-1").GetString(Encoding.GetEncoding("gb2312").GetBytes("米饭"));
            Assert.Equal("米饭", stored.Latin1ToGB2312());
            Assert.Equal("", ((string)null).Latin1ToGB2312());
        }
    }
}
