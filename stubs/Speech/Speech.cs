// Stand-in for the speech SDK (Microsoft.CognitiveServices.Speech), written from this project's callers.
// The speech service is a cloud service that can't be had here: every synthesis ends cancelled, saying so.
using System;
using System.Threading.Tasks;

namespace Microsoft.CognitiveServices.Speech
{
    public enum ResultReason
    {
        Canceled,
        SynthesizingAudioCompleted,
    }

    public class SpeechConfig
    {
        internal string Region { get; private set; }

        public int OutputFormat { get; set; }

        public static SpeechConfig FromSubscription(string subscriptionKey, string region)
        {
            return new SpeechConfig { Region = region };
        }
    }

    public class SpeechSynthesisResult
    {
        public ResultReason Reason { get; internal set; }

        internal string ErrorDetails { get; set; }
    }

    public class SpeechSynthesisCancellationDetails
    {
        public string ErrorDetails { get; private set; }

        public static SpeechSynthesisCancellationDetails FromResult(SpeechSynthesisResult result)
        {
            return new SpeechSynthesisCancellationDetails { ErrorDetails = result.ErrorDetails };
        }
    }

    public class SpeechSynthesizer : IDisposable
    {
        private readonly SpeechConfig config;

        public SpeechSynthesizer(SpeechConfig config, Audio.AudioConfig audioConfig = null)
        {
            this.config = config;
        }

        /// <summary>
        /// Sends nothing and always ends cancelled, naming the region; the SDK sends the SSML to
        /// the speech service.
        /// </summary>
        public Task<SpeechSynthesisResult> SpeakSsmlAsync(string ssml)
        {
            return Task.FromResult(new SpeechSynthesisResult
            {
                Reason = ResultReason.Canceled,
                ErrorDetails = "No speech service can be reached for region '" + config.Region + "'.",
            });
        }

        public Task StopSpeakingAsync()
        {
            return Task.FromResult(0);
        }

        public void Dispose()
        {
        }
    }
}

namespace Microsoft.CognitiveServices.Speech.Audio
{
    public class AudioConfig : IDisposable
    {
        /// <summary>
        /// Ignores the file name and writes nothing; the SDK writes the audio there.
        /// </summary>
        public static AudioConfig FromWavFileOutput(string filename)
        {
            return new AudioConfig();
        }

        public void Dispose()
        {
        }
    }
}
