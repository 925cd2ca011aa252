# Stand-in for YouTube as YoutubeExplode 6.6.2 (under TalteVan's YouTubeService) asks it, over
# https through the proxy. The videos and playlists are data/www.youtube.com/videos.json and
# playlists.json; answers are the JSON YoutubeExplode reads, computed from them and the request:
#   POST /youtubei/v1/search   {query, params, continuation}: the videos and playlists whose title,
#        author or description hold every word of the query, YOUTUBE_PAGE a page; a further page
#        is asked with the continuation token of the one before.
#   GET  /sw.js_data           the visitor data (")]}'" and JSON, the string at [0][2][0][0][13]).
#   POST /youtubei/v1/player   {videoId}: details and one audio stream on the media server below,
#        or playability ERROR for an unknown id.
#   POST /youtubei/v1/next     {playlistId, playlistIndex}: the playlist's videos from that index
#        on, YOUTUBE_PAGE at most (YoutubeExplode asks again from the last index it got).
# The media server (MEDIA_HOST /videoplayback?id=) sends the video's sound: its title and
# description spoken, then a tone, for the video's length; it takes range=a-b and Range headers.

import base64

YOUTUBE = "www.youtube.com"
MEDIA_HOST = "rr1---sn-standin.googlevideo.com"
YOUTUBE_PAGE = 5


def _yt_data(name):
    with open(os.path.join(DATA_DIR, YOUTUBE, name), encoding="utf-8") as f:
        return json.load(f)


def _yt_json(obj, status=200):
    return text(json.dumps(obj, ensure_ascii=False), status, "application/json; charset=utf-8")


def _yt_body(req):
    try:
        return json.loads(req.body.decode("utf-8") or "{}")
    except ValueError:
        return {}


def _yt_time(seconds):
    return "%d:%02d" % divmod(seconds, 60)


def _yt_thumbnails(url):
    return {"thumbnails": [{"url": url, "width": 480, "height": 360}]}


def _yt_byline(v):
    return {"runs": [{"text": v["author"], "navigationEndpoint": {"browseEndpoint": {"browseId": v["channelId"]}}}]}


def _yt_video_renderer(v):
    return {"videoRenderer": {
        "videoId": v["id"], "title": {"runs": [{"text": v["title"]}]}, "longBylineText": _yt_byline(v),
        "lengthText": {"simpleText": _yt_time(v["seconds"])},
        "thumbnail": _yt_thumbnails("https://i.ytimg.com/vi/%s/hqdefault.jpg" % v["id"])}}


def _yt_playlist_lockup(p):
    return {"lockupViewModel": {
        "contentId": p["id"], "contentType": "LOCKUP_CONTENT_TYPE_PLAYLIST",
        "contentImage": {"collectionThumbnailViewModel": {"primaryThumbnail": {"thumbnailViewModel": {"image": {
            "sources": [{"url": "https://i.ytimg.com/vi/%s/hqdefault.jpg" % p["videos"][0], "width": 480, "height": 360}]}}}}},
        "metadata": {"lockupMetadataViewModel": {
            "title": {"content": p["title"]},
            "metadata": {"contentMetadataViewModel": {"metadataRows": [{"metadataParts": [{"text": {
                "content": p["author"],
                "commandRuns": [{"onTap": {"innertubeCommand": {"browseEndpoint": {"browseId": p["channelId"]}}}}]}}]}]}}}}}}


def _yt_matches(query, *fields):
    words = query.lower().split()
    haystack = " ".join(fields).lower()
    return bool(words) and all(w in haystack for w in words)


@route(YOUTUBE, "/youtubei/v1/search", methods=("POST",))
def youtube_search(req):
    body = _yt_body(req)
    query, offset = body.get("query") or "", 0
    if body.get("continuation"):
        try:
            offset, _, query = base64.urlsafe_b64decode(body["continuation"].encode()).decode("utf-8").partition(":")
            offset = int(offset)
        except ValueError:
            return _yt_json({"error": {"code": 400, "message": "Request contains an invalid argument."}}, 400)
    kind = {"EgIQAQ%3D%3D": "video", "EgIQAw%3D%3D": "playlist"}.get(body.get("params"))
    found = []
    if kind != "playlist":
        found += [_yt_video_renderer(v) for v in _yt_data("videos.json")
                  if _yt_matches(query, v["title"], v["author"], v["description"])]
    if kind != "video":
        found += [_yt_playlist_lockup(p) for p in _yt_data("playlists.json") if _yt_matches(query, p["title"], p["author"])]
    items = [{"itemSectionRenderer": {"contents": found[offset:offset + YOUTUBE_PAGE]}}]
    if offset + YOUTUBE_PAGE < len(found):
        token = base64.urlsafe_b64encode(("%d:%s" % (offset + YOUTUBE_PAGE, query)).encode("utf-8")).decode()
        items.append({"continuationItemRenderer": {"continuationEndpoint": {"continuationCommand": {"token": token}}}})
    if body.get("continuation"):
        return _yt_json({"onResponseReceivedCommands": [{"appendContinuationItemsAction": {"continuationItems": items}}]})
    return _yt_json({"contents": {"twoColumnSearchResultsRenderer": {"primaryContents": {
        "sectionListRenderer": {"contents": items}}}}})


@route(YOUTUBE, "/sw.js_data")
def youtube_visitor_data(req):
    visitor = base64.urlsafe_b64encode(secrets.token_bytes(12)).decode()
    return text(")]}'" + json.dumps([["data", 0, [[[None] * 13 + [visitor]]]]]), 200, "application/json; charset=utf-8")


def _yt_sound(v):
    return spoken_mp3("%s. %s" % (v["title"], v["description"]), v["seconds"], 330)


@route(YOUTUBE, "/youtubei/v1/player", methods=("POST",))
def youtube_player(req):
    video_id = _yt_body(req).get("videoId") or ""
    v = next((v for v in _yt_data("videos.json") if v["id"] == video_id), None)
    if v is None:
        return _yt_json({"playabilityStatus": {"status": "ERROR", "reason": "Questo video non è disponibile"}})
    size = len(_yt_sound(v))
    url = "https://%s/videoplayback?id=%s&itag=140&mime=audio%%2Fmpeg&clen=%d" % (MEDIA_HOST, v["id"], size)
    return _yt_json({
        "playabilityStatus": {"status": "OK"},
        "videoDetails": {"videoId": v["id"], "title": v["title"], "author": v["author"], "channelId": v["channelId"],
                         "lengthSeconds": str(v["seconds"]), "shortDescription": v["description"], "viewCount": "0",
                         "thumbnail": _yt_thumbnails("https://i.ytimg.com/vi/%s/hqdefault.jpg" % v["id"])},
        "streamingData": {"formats": [], "adaptiveFormats": [{
            "itag": 140, "url": url, "mimeType": 'audio/mpeg; codecs="mp3"', "bitrate": 32000,
            "contentLength": str(size), "approxDurationMs": str(v["seconds"] * 1000), "audioQuality": "AUDIO_QUALITY_LOW"}]}})


@route(YOUTUBE, "/youtubei/v1/next", methods=("POST",))
def youtube_next(req):
    body = _yt_body(req)
    p = next((p for p in _yt_data("playlists.json") if p["id"] == body.get("playlistId")), None)
    if p is None:
        return _yt_json({"contents": {"twoColumnWatchNextResults": {}}})
    videos = {v["id"]: v for v in _yt_data("videos.json")}
    start = max(0, int(body.get("playlistIndex") or 0))
    rows = [{"playlistPanelVideoRenderer": {
        "videoId": vid, "title": {"simpleText": videos[vid]["title"]}, "longBylineText": _yt_byline(videos[vid]),
        "navigationEndpoint": {"watchEndpoint": {"videoId": vid, "playlistId": p["id"], "index": i}},
        "lengthText": {"simpleText": _yt_time(videos[vid]["seconds"])},
        "thumbnail": _yt_thumbnails("https://i.ytimg.com/vi/%s/hqdefault.jpg" % vid)}}
        for i, vid in enumerate(p["videos"]) if i >= start][:YOUTUBE_PAGE]
    return _yt_json({"responseContext": {"visitorData": body.get("context", {}).get("client", {}).get("visitorData") or ""},
                     "contents": {"twoColumnWatchNextResults": {"playlist": {"playlist": {
                         "title": p["title"], "ownerName": {"simpleText": p["author"]},
                         "totalVideosText": {"runs": [{"text": str(len(p["videos"]))}, {"text": " video"}]},
                         "contents": rows}}}}})


@route(MEDIA_HOST, "/videoplayback")
def youtube_media(req):
    v = next((v for v in _yt_data("videos.json") if v["id"] == req.arg("id")), None)
    return media_response(req, _yt_sound(v), "audio/mpeg") if v else text("Not Found", 404)
