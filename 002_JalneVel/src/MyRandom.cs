/*
 * Builds random test data from fixed lists. All draws go through one shared Random under a lock.
 * ID numbers get a computed check character, so they have a valid form.
 */
using System;
using System.Text;

namespace JalneVel
{
    /// <summary>Made-up personal data for filling sheets: names, ID numbers, mobile numbers, education, provinces.</summary>
    public class MyRandom
    {
        private static readonly Random random = new Random();
        private static readonly string[] surnames = "王 李 张 刘 陈 杨 黄 赵 吴 周 徐 孙 马 朱 胡 郭 何 林 高 罗 欧阳 司马".Split(' ');
        private const string given = "伟芳娜敏静丽强磊军洋勇艳杰娟涛明超秀霞平刚桂英华玉兰建国志文斌宇浩然子轩欣怡雨婷";
        private static readonly string[] regions = "110101 110105 120101 310101 310115 320102 330102 330106 370102 420102 440103 440305 510104 610102".Split(' ');
        private static readonly string[] phonePrefixes = "130 131 132 133 135 136 137 138 139 150 151 152 155 157 158 159 177 180 181 186 187 188 189 199".Split(' ');
        private static readonly string[] educations = "小学 初中 高中 中专 大专 本科 硕士 博士".Split(' ');
        private static readonly string[] provinces = ("北京市 天津市 上海市 重庆市 河北省 山西省 辽宁省 吉林省 黑龙江省 江苏省 浙江省 安徽省 福建省 江西省 山东省 河南省 湖北省 " +
            "湖南省 广东省 海南省 四川省 贵州省 云南省 陕西省 甘肃省 青海省 台湾省 内蒙古自治区 广西壮族自治区 西藏自治区 宁夏回族自治区 " +
            "新疆维吾尔自治区 香港特别行政区 澳门特别行政区").Split(' ');

        private static int Next(int max)
        {
            // Random is not thread-safe, so every draw holds its lock.
            lock (random)
                return random.Next(max);
        }

        private static string Pick(string[] items)
        {
            return items[Next(items.Length)];
        }

        /// <summary>A surname followed by n given-name characters.</summary>
        public static string SJ_XingMing(int n)
        {
            // Some surnames have two characters, so a name is n+1 or n+2 characters long.
            var name = new StringBuilder(Pick(surnames));
            for (var i = 0; i < n; i++)
                name.Append(given[Next(given.Length)]);
            return name.ToString();
        }

        /// <summary>An 18-character ID number: region, birth date (1950–2005), sequence and its check digit.</summary>
        public static string SJ_ID()
        {
            // Next(20440) is added to 1950-01-01 and reaches at most 2005-12-17.
            var birth = new DateTime(1950, 1, 1).AddDays(Next(365 * 56));
            // Six region digits, eight date digits and three sequence digits make 17 digits, so
            // id[i] - '0' is always 0–9.
            var id = Pick(regions) + birth.ToString("yyyyMMdd") + Next(1000).ToString("000");
            var factors = new[] { 7, 9, 10, 5, 8, 4, 2, 1, 6, 3, 7, 9, 10, 5, 8, 4, 2 };
            var sum = 0;
            for (var i = 0; i < 17; i++)
                sum += (id[i] - '0') * factors[i];
            // The weighted sum modulo 11 picks the check character. A remainder of 2 gives 'X'.
            return id + "10X98765432"[sum % 11];
        }

        /// <summary>An 11-digit mobile number.</summary>
        public static string SJ_phone()
        {
            // Next gives 0–99999999, padded to eight digits, so the result always has 3 + 8 = 11
            // digits.
            return Pick(phonePrefixes) + Next(100000000).ToString("00000000");
        }

        /// <summary>An education level (小学 … 博士).</summary>
        public static string SJ_xueli()
        {
            return Pick(educations);
        }

        /// <summary>A provincial-level division's full name.</summary>
        public static string SJ_shengfen()
        {
            return Pick(provinces);
        }
    }
}
